/*
 * Shows the synopsis and icon of the node named by the Nodal_Id query parameter. On load it takes
 * the user ID from the signed-in identity and reads the provider and connection string from app
 * settings. It builds an MM_Nodes.Nodes object from these and reads the node's display row. The
 * synopsis table is hidden when the synopsis is missing or empty. A present icon goes into
 * SharedValues.ImageData and the image points at ~/showimage.aspx; without one the image is
 * collapsed and hidden, and the ImgExist hidden field records which case applied.
 */
using System;
using System.Data;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Configuration;
using Microsoft.VisualBasic;

public partial class NodalDisplayArea : System.Web.UI.UserControl
{
    protected Label sSynopsis;
    protected HtmlTable sSynTab;

    protected Nodal_Display_Alerts Alerts1;
    
    protected Nodal_Display_Nodes Nodes1;
    
    protected Nodal_Display_Documents Documents1;
    
    protected Nodal_Display_MyData MyData1;
    
    protected HiddenField ImgExist;
    
    protected Image imgNode;
    
    protected Nodal_Display_Metrics Metrics1;
    private MM_Nodes.Nodes oNodes;

    private int Nodal_Id;
    private int UserID;

    private string Provider;
    private string Connection;


    protected void Page_Load(object sender, System.EventArgs e)
    {
        // The identity name must be a numeric user ID, since Convert.ToInt32 throws on other text.
        UserID = Convert.ToInt32(this.Page.User.Identity.Name);
        Provider = ConfigurationManager.AppSettings["Provider"];
        Connection = ConfigurationManager.AppSettings["ConnectionString"];
        // An empty parameter leaves Nodal_Id at its default of 0.
        if (Request.QueryString["Nodal_Id"] != "")
        {
            Nodal_Id = Convert.ToInt32(Request.QueryString["Nodal_Id"]);
        }
        oNodes = new MM_Nodes.Nodes(Provider, Connection);
        IDataReader DataIconSyn;
        DataIconSyn = oNodes.GetNodalDisplayInformationforNode(Nodal_Id);
        if (DataIconSyn != null)
        {
            // Only the first row is used; with no row the synopsis and icon are hidden, as for a
            // node without them.
            bool hasRow = DataIconSyn.Read();
            if (hasRow && !(Information.IsDBNull(DataIconSyn["Synopsis"])))
            {
                sSynopsis.Text = DataIconSyn["Synopsis"].ToString();
                if ((DataIconSyn["Synopsis"].ToString()) == "")
                {
                    sSynTab.Style.Add("display", "none");
                }
            }
            else
            {
                sSynTab.Style.Add("display", "none");
            }
            if (hasRow && !(Information.IsDBNull(DataIconSyn["ICON"])))
            {
                SharedValues.ImageData = (byte[])DataIconSyn["ICON"];
                imgNode.ImageUrl = "~/showimage.aspx";
                // "1" marks that an icon was found, and an empty string marks that none was.
                ImgExist.Value = "1";


                DataIconSyn.Close();
            }
            else
            {
                SharedValues.ImageData = null;
                imgNode.Height = Unit.Pixel(0);
                imgNode.Width = Unit.Pixel(0);
                imgNode.Style.Add("display", "none");
                ImgExist.Value = "";
                DataIconSyn.Close();
            }
        }
    }

    public NodalDisplayArea() {
        this.Load += new System.EventHandler(this.Page_Load);
    }
}
