/*
 * Navigation bar that needs a UserType in session. Without one it signs the user out and redirects
 * to login.aspx; otherwise it records the type and the numeric user ID and runs the navigation and
 * favourites loaders. Both logout link buttons end in one routine, which passes the current time
 * to Update_MMUser_LoginTime, abandons the session, signs out and redirects to login.aspx.
 * Unhandled errors on the control redirect to the shared exception page.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Configuration;
using Microsoft.VisualBasic;

public partial class navigationbar : System.Web.UI.UserControl {
    protected string UserType;
    private int UserID;
    private MM_User.Authentication oAuthentication;
    private MM_User.User oUser;

    protected void Page_Load(object sender, System.EventArgs e) {
        
        string szProvider, szConnection;
        szProvider = ConfigurationManager.AppSettings["Provider"];
        szConnection = ConfigurationManager.AppSettings["ConnectionString"];
        oAuthentication = new MM_User.Authentication(szProvider, szConnection);

        // A missing session value, for example after the session expires while the forms ticket is
        // still valid, sends the user back to login.
        if (Session["UserType"] == null)
        {
            FormsAuthentication.SignOut();
            Response.Redirect("login.aspx");
        }
        else
        {
            UserType = Session["UserType"].ToString();
            UserID = Convert.ToInt32(this.Page.User.Identity.Name);

            LoadNavigationBarForUserType();
            LoadUserFavourites();
        }
    }

    private void LoadNavigationBarForUserType()
    {
    }

    private void LoadUserFavourites()
    {
        
    }

    protected void btnLogout_Click(object sender, System.EventArgs e)
    {
        oAuthentication.Update_MMUser_LoginTime(UserID, DateAndTime.Now);
        Session.Abandon();
        FormsAuthentication.SignOut();
        Response.Redirect("login.aspx");
        
    }
    /// <summary>
    /// Delegates so that both logout links behave the same way.
    /// </summary>
    protected void btnLogout1_Click(object sender, System.EventArgs e)
    {
     btnLogout_Click(sender, e);
    }



    protected LinkButton btnLogout;

    protected LinkButton btnLogout1;
    
    protected favourites Favourites1;
    
    public navigationbar() {
        this.Error += new System.EventHandler(this.Page_Error);
        this.Load += new System.EventHandler(this.Page_Load);
    }

    /// <summary>
    /// Handlers are attached only when the buttons exist.
    /// </summary>
    protected override void OnInit(System.EventArgs e) {
        base.OnInit(e);
        if (btnLogout != null) {
            btnLogout.Click += new System.EventHandler(this.btnLogout_Click);
        }
        if (btnLogout1 != null) {
            btnLogout1.Click += new System.EventHandler(this.btnLogout1_Click);
        }
    }

    protected void Page_Error(object sender, System.EventArgs e) {
        Response.Redirect("../External/Exception.aspx");
    }
}
