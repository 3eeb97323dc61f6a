using System;
using System.ComponentModel;
using System.Web.UI;
using System.Web.UI.WebControls;

namespace GenderPickerProject
{
    [ToolboxData("<{0}:GenderPicker runat=server></{0}:GenderPicker>")]
    [DefaultProperty("Text")]
    public class GenderPicker : RadioButtonList
    {

        protected override void OnInit(EventArgs e)
        {
          base.OnInit(e);
          //ensure the child controls are created, instead of
          // waiting for the page to invoke the ASP.NET control hierarchy methods
          EnsureChildControls();
        }
        protected override void CreateChildControls()
        {
            Controls.Clear();                    
            LoadGenders();
        }

        private void LoadGenders()
        {
            // Clearing first keeps the list at exactly three items if child controls are
            // recreated.
            this.Items.Clear();
            this.Items.Add(new ListItem("Male","m"));
            this.Items.Add(new ListItem("Female", "f"));
            // The "?" code is the value submitted when this option is selected, so anything
            // reading SelectedValue must expect it besides "m" and "f".
            this.Items.Add(new ListItem("Prefer not to respond", "?"));

        }

   
    }
}
