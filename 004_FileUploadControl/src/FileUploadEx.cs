/*
 * Renders a file picker, a validator and an "Upload" link as one composite control, then checks
 * and saves the posted file. OnLoad hooks the validator and the link to their handlers and gives
 * both the control's ValidationGroup. When the link is clicked, page validation runs the server
 * check first: it records in ViewState whether a file came and its lowercase extension, keeps the
 * posted file, and rejects types outside FileTypeRange or images narrower than MinWidth. The click
 * handler then saves the file only if the page is valid and a file was recorded.
 */
using System.ComponentModel;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System;
using System.Drawing;
using System.IO;
using System.Linq;

namespace FileUploadControl
{
    [
    DefaultProperty("SaveFolder"),
    ToolboxData("<{0}:FileUploadEx runat=server></{0}:FileUploadEx>"), 
    ToolboxBitmap(typeof(FileUploadEx),"fileUpload.bmp")
    ]
    public class FileUploadEx : CompositeControl
    {
       #region Child Controls
        /// <summary>
        /// Created with the control, so the instances wired in OnLoad are the same ones
        /// CreateChildControls later places in the panel.
        /// </summary>
        private FileUpload fuFileUpload = new FileUpload();
        private CustomValidator valCustomValidator = new CustomValidator();
        private LinkButton lbUpload = new LinkButton();
        #endregion

        #region Public Properties
        /// <summary>
        /// Indicates wether the upload was successful
        /// </summary>
        [DefaultValue(""), Category("Appearance")]
        public bool GotFile
        {
            get
            {
                // Kept in ViewState so the flag survives to later postbacks; until validation
                // first sets it, it reads as false.
                if (ViewState["GotFile"] == null)
                    return false;
                return Convert.ToBoolean(ViewState["GotFile"]);
            }
            private set
            {
                ViewState["GotFile"] = value;
            }
        }

        /// <summary>
        /// Retrieves the file extension that was uploaded
        /// </summary>
        public string FileExtension
        {
            get
            {
                if (ViewState["FileExtension"] == null)
                    return string.Empty;
                return Convert.ToString(ViewState["FileExtension"]);
            }
            private set
            {
                ViewState["FileExtension"] = value;
            }
        }

        /// <summary>
        /// Give us the uploaded file through this property as 'HttpPostedFile'
        /// </summary>
        public HttpPostedFile FilePost
        {
            get
            {
                return mFilePost;
            }
            private set
            {
                mFilePost = value;
            }
        }
        #endregion
        #region Uploading properties
        [DefaultValue("FileUploadEx"), Category("UploadProperties"), Description("ValidationGroup. Set if part of form")]
        public string ValidationGroup
        {
            get
            {
                if (ViewState["ValidationGroup"] == null)
                    return "";
                return Convert.ToString(ViewState["ValidationGroup"]);
            }
            set
            {
                ViewState["ValidationGroup"] = value;
            }
        }

        [DefaultValue("jpg;jpeg;gif;bmp;png"), Category("UploadProperties"), Description("Allowed file extensions, seperated by ';' and without '.'")]
        public string FileTypeRange
        {
            get
            {
                // Entries must be lowercase and have no dot, because they are matched exactly
                // against the lowercased extension without its leading dot.
                if (ViewState["FileTypeRange"] == null)
                    return "jpg;jpeg;gif;bmp;png";
                return Convert.ToString(ViewState["FileTypeRange"]);
            }
            set
            {
                ViewState["FileTypeRange"] = value;
            }
        }

        [DefaultValue("0"), Category("UploadProperties"), Description("The minimum width of an image in pixels. Only considered if 'IsImage=true'"),Bindable(true)]
        public int MinWidth
        {
            get
            {
                if (ViewState["MinWidth"] == null)
                    return 0;
                return Convert.ToInt32(ViewState["MinWidth"]);
            }
            set
            {
                ViewState["MinWidth"] = value;
            }
        }

        /// <summary>
        /// Held only in a field, not in ViewState, so it must be set on every request (for example
        /// in markup) before the upload click runs.
        /// </summary>
        string msSaveFolder;
        [DefaultValue(""), Category("UploadProperties")]
        public string SaveFolder
        {
            set
            {
                msSaveFolder = value;
            }
            get
            {
                return msSaveFolder;
            }
        }

        [DefaultValue("false"), Category("UploadProperties")]
        public bool IsImage
        {
            set
            {
                ViewState["IsImage"] = value;
            }
            get
            {
                if (ViewState["IsImage"] == null)
                    return false;
                return Convert.ToBoolean(ViewState["IsImage"]);
            }
        }
        #endregion



        #region Retrieving Data

        /// <summary>
        /// Set only while validation runs in the current request; on any other request it stays
        /// null.
        /// </summary>
        HttpPostedFile mFilePost = null;
        #endregion

        #region Events
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // Hooked up in OnLoad because postback events such as the click and server validation
            // are raised after Load.
            valCustomValidator.ServerValidate += new ServerValidateEventHandler(valCustomValidator_ServerValidate);
            lbUpload.Click += new EventHandler(lbUpload_Click);
            // Copied on every load so a ValidationGroup set by the page also applies to this
            // validator and to the upload link that runs it.
            valCustomValidator.ValidationGroup = ValidationGroup;
            lbUpload.ValidationGroup = ValidationGroup;
        }

        /// <summary>
        /// Check the user input
        /// </summary>
        void valCustomValidator_ServerValidate(object source, ServerValidateEventArgs args)
        {
            // When no file was posted, args.IsValid keeps its default, so the check passes and
            // GotFile is cleared, so no earlier upload is saved again.
            GotFile = false;
            if (fuFileUpload.HasFile)
            {
                GotFile = true;

                // Example: "Photo.JPG" gives ".jpg" here and "jpg" after the dot is stripped
                // below.
                FileExtension = Path.GetExtension(fuFileUpload.PostedFile.FileName).ToLower();
                if (FileExtension.StartsWith("."))
                    FileExtension = FileExtension.Substring(1);
                mFilePost = fuFileUpload.PostedFile;

                //Check if the file type is OK
                string[] allowedTypes;
                // Split keeps empty entries, so a trailing ';' adds "" to the list, which matches
                // a file that has no extension.
                allowedTypes = FileTypeRange.Split(';');
                if (!allowedTypes.Contains(FileExtension))
                {
                    args.IsValid = false;
                    valCustomValidator.Text = "The file format you specified is not supported";
                    return;
                }

                //Check the dimension of the image
                if (MinWidth > 0 && IsImage)
                {
                    // The image is decoded from the posted stream only to read its width and is
                    // disposed right after the check.
                    using (System.Drawing.Image img = System.Drawing.Image.FromStream(fuFileUpload.PostedFile.InputStream))
                    if (img.PhysicalDimension.Width < MinWidth)
                    {
                        args.IsValid = false;
                        valCustomValidator.Text = string.Format("Your image should at least be {0} pixels wide!", MinWidth);
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Upload the file
        /// </summary>
        void lbUpload_Click(object sender, EventArgs e)
        {
            // A LinkButton validates its ValidationGroup before raising Click, so this reflects
            // the outcome of valCustomValidator_ServerValidate.
            if (Page.IsValid)
            {
                if (GotFile)
                {
                    
                    // A null or empty SaveFolder also ends here, since Directory.Exists returns
                    // false for it.
                    if (!Directory.Exists(SaveFolder))
                    {
                        throw new DirectoryNotFoundException();
                    }

                    

                    // The client's file name is dropped for a new GUID; for example, SaveFolder
                    // "C:\Up" with extension "png" gives "C:\Up\<guid>.png".
                    string FileName = SaveFolder + @"\" + Guid.NewGuid().ToString() + "." + FileExtension;
                    fuFileUpload.SaveAs(FileName);
                }
            }
        }
        #endregion

        #region Building up Control
        protected override void CreateChildControls()
        {
            base.CreateChildControls();

            Panel panel = new Panel();

            // Fixed IDs let the posted file and the link's click be matched back to these children
            // on postback; the composite control prefixes them with its own ID.
            fuFileUpload.ID = "FileUpload1";
            panel.Controls.Add(fuFileUpload);
            panel.Controls.Add(new LiteralControl("<br/>"));

            valCustomValidator.ID = "valCustomValidator";
            // Placeholder texts; the validator is hidden while valid, and a failed check replaces
            // Text with the specific message.
            valCustomValidator.ErrorMessage = "Error";
            valCustomValidator.Text = "Text";
            panel.Controls.Add(valCustomValidator);
            panel.Controls.Add(new LiteralControl("<br/>"));

            lbUpload.Text = "Upload";
            panel.Controls.Add(lbUpload);
            panel.Controls.Add(new LiteralControl("<br/>"));

            Controls.Add(panel);
        }
        #endregion
    }
}
