/*
 * Hosts the alerts, nodes, documents, personal data and metrics child controls, and sends the
 * browser to the shared exception page when this control raises an unhandled error.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;

public partial class DocumentArea : System.Web.UI.UserControl
{
    protected Controls_Alerts Alerts1;
    
    protected Controls_Nodes Nodes1;
    
    protected Controls_Documents Documents1;
    
    protected Controls_MyData MyData1;
    
    protected Controls_Metrics Metrics1;
    
    public DocumentArea() 
    {
        this.Error += new System.EventHandler(this.Page_Error);
    }

    protected void Page_Error(object sender, System.EventArgs e) 
    {
        // The relative path resolves against the current request URL, one folder up.
        Response.Redirect("../External/Exception.aspx");
    }
}
