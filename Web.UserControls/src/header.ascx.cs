/*
 * Header control that provides site search and logout. Page_Load builds the authentication object
 * from app settings, takes the user ID from the signed-in identity and registers the control with
 * AjaxPro. It also makes the search box the form's default focus and its Enter target. The search
 * button stores the text in session and redirects to the search page. Logout passes the current
 * time to Update_MMUser_LoginTime, ends the session and forms sign-in, and returns to login.aspx;
 * it relies on fields set in Page_Load, which runs before click events in the page life cycle.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using AjaxPro;
using System.Configuration;
using Microsoft.VisualBasic;

public partial class includes_header : System.Web.UI.UserControl {
    protected string ImgURL;
    private MM_CommonFunctions.CommonFunctions ObjCommon;
    protected string sHTMLFile;
    
    private MM_User.Authentication oAuthentication;
    private MM_User.User oUser;
    private string UserID;
    
    protected TextBox txtSearch;
    
    protected Button btnSubmit;
    
    protected ImageButton Logout;

    protected void btnSubmit_Click(object sender, System.EventArgs e) {
        // Empty input does nothing, and the query is URL-encoded before the redirect.
        if (txtSearch.Text != "") {
            Session["SearchString"] = txtSearch.Text;
            Response.Redirect("~/searches/searches.aspx?q=" + Server.UrlEncode(txtSearch.Text));
        }
    }
    protected void Logout_Click(object sender, ImageClickEventArgs e)
    {
        oAuthentication.Update_MMUser_LoginTime(Convert.ToInt32(UserID), DateAndTime.Now);
        Session.Abandon();
        FormsAuthentication.SignOut();
        Response.Redirect(  "login.aspx");
    }

    protected void Page_Load(object sender, System.EventArgs e)
    {

        string szProvider, szConnection;
        szProvider = ConfigurationManager.AppSettings["Provider"];
        szConnection = ConfigurationManager.AppSettings["ConnectionString"];
        oAuthentication = new MM_User.Authentication(szProvider, szConnection);
        UserID = this.Page.User.Identity.Name;
        Utility.RegisterTypeForAjax(typeof(includes_header));
        txtSearch.Attributes.Add("onKeyPress", "return Even(this)");
        this.Page.Form.DefaultButton = btnSubmit.UniqueID;
        this.Page.Form.DefaultFocus = txtSearch.ClientID;
        // InStr returns a 1-based position or 0 and compares case-sensitively; for example,
        // "~/home.aspx" gives a nonzero position and so the "./" path.
        if ((Strings.InStr(this.Page.AppRelativeVirtualPath, "home.aspx", Microsoft.VisualBasic.CompareMethod.Binary) != 0))
        {
            ImgURL = "./images.Close.gif";
        }
        else
        {
            ImgURL = "../images.Close.gif";
        }
    }

    protected override void OnInit(System.EventArgs e) {
        base.OnInit(e);
        if (btnSubmit != null) {
            btnSubmit.Click += new System.EventHandler(this.btnSubmit_Click);
        }
        if (Logout != null) {
            Logout.Click += new ImageClickEventHandler(this.Logout_Click);
        }
    }

    public includes_header() {
        this.Load += new System.EventHandler(this.Page_Load);
    }
}
