/*
 * Redirects to the shared exception page when this footer control raises an unhandled error.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

public partial class footer : System.Web.UI.UserControl {
    public footer() {
        this.Error += new System.EventHandler(this.Page_Error);
    }

    protected void Page_Error(object sender, System.EventArgs e) {
        Response.Redirect("../External/Exception.aspx");
    }
}
