' Declares four player modes; as listed they take the values 0 to 3.
Imports Microsoft.VisualBasic
Imports System.ComponentModel

Namespace Enumerations
<Description("Player mode can be Invisible, None, Mini and Full")> _
Public Enum PlayerMode
    Invisible
    None
    Mini
    Full
End Enum
End Namespace
