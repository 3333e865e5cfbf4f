/*
 * Gives ASP.NET page code access to shared helpers and backs four pages that show a user's
 * documents, alerts, nodes and data tables. The My classes hand out one computer, user and log
 * object per context, each created on first read, plus the current request and response when a web
 * context exists. Each page keeps its controls in private fields reached through properties, and
 * the action page is the only one whose load does work. On load it reads the numeric user id and
 * connection settings, records the node id from the query string in session and a hidden field,
 * and shows the node's description; an unhandled error ends the session and sends the browser to
 * an error page.
 */
using System;
using System.Data;

namespace My {
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0")]
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
    internal class MyComputer : global::Microsoft.VisualBasic.Devices.ServerComputer {
        [global::System.Diagnostics.DebuggerHiddenAttribute()]
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
        public MyComputer() {
        }
    }

    [global::Microsoft.VisualBasic.HideModuleName()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0")]
    [global::Microsoft.VisualBasic.CompilerServices.StandardModule()]
    internal sealed class MyProject {
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
        [global::System.Runtime.InteropServices.ComVisibleAttribute(false)]
        internal sealed class ThreadSafeObjectProvider<T>
            where T : new() {
            /// <summary>
            /// Holds the value per context instead of in a plain field, so separate contexts do not
            /// share an instance.
            /// </summary>
            private readonly global::Microsoft.VisualBasic.MyServices.Internal.ContextValue<T> m_Context = new global::Microsoft.VisualBasic.MyServices.Internal.ContextValue<T>();

            internal T GetInstance {
                [global::System.Diagnostics.DebuggerHiddenAttribute()]
                get {
                    T Value = m_Context.Value;
                    // A null slot means this context has not asked yet, so a fresh instance is
                    // built and stored for the next read to find.
                    if ((Value == null)) {
                        T newValue = new T();
                        m_Context.Value = newValue;
                        return newValue;
                    }
                    else {
                        return Value;
                    }
                }
            }
        }

        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Computer")]
        internal static MyComputer Computer {
            [global::System.Diagnostics.DebuggerHiddenAttribute()]
            get {
                return m_ComputerObjectProvider.GetInstance;
            }
        }

        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.User")]
        internal static global::Microsoft.VisualBasic.ApplicationServices.WebUser User {
            [global::System.Diagnostics.DebuggerHiddenAttribute()]
            get {
                return m_UserObjectProvider.GetInstance;
            }
        }

        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Request")]
        internal static global::System.Web.HttpRequest Request {
            [global::System.Diagnostics.DebuggerHiddenAttribute()]
            get {
                global::System.Web.HttpContext current = global::System.Web.HttpContext.Current;
                if ((current == null)) {
                    return null;
                }
                else {
                    return current.Request;
                }
            }
        }

        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Response")]
        internal static global::System.Web.HttpResponse Response {
            [global::System.Diagnostics.DebuggerHiddenAttribute()]
            get {
                global::System.Web.HttpContext current = global::System.Web.HttpContext.Current;
                // Same rule as Request: with no current context this returns null.
                if ((current == null)) {
                    return null;
                }
                else {
                    return current.Response;
                }
            }
        }

        [global::System.ComponentModel.Design.HelpKeywordAttribute("My.Application.Log")]
        internal static global::Microsoft.VisualBasic.Logging.AspLog Log {
            [global::System.Diagnostics.DebuggerHiddenAttribute()]
            get {
                return m_LogObjectProvider.GetInstance;
            }
        }

        /// <summary>
        /// The three providers are static, so every caller shares each provider, while the provider
        /// itself keeps instances apart per context.
        /// </summary>
        private static readonly MyProject.ThreadSafeObjectProvider<MyComputer> m_ComputerObjectProvider = new MyProject.ThreadSafeObjectProvider<MyComputer>();

        private static readonly MyProject.ThreadSafeObjectProvider<global::Microsoft.VisualBasic.ApplicationServices.WebUser> m_UserObjectProvider = new MyProject.ThreadSafeObjectProvider<global::Microsoft.VisualBasic.ApplicationServices.WebUser>();

        private static readonly MyProject.ThreadSafeObjectProvider<global::Microsoft.VisualBasic.Logging.AspLog> m_LogObjectProvider = new MyProject.ThreadSafeObjectProvider<global::Microsoft.VisualBasic.Logging.AspLog>();
    }
}

/// <summary>
/// The FavouritesNodes/MyDocuments.aspx page: the documents the signed-in user created.
/// </summary>
public class FavouritesNodes_MyDocuments : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState {
    /// <summary>
    /// Backing field for NodalDisplayArea; the attribute ties the field to that property name.
    /// </summary>
    [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("NodalDisplayArea")]
    private Controls_Documents _NodalDisplayArea;
    
    [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("hdnNodeID")]
    private System.Web.UI.HtmlControls.HtmlInputHidden _hdnNodeID;
    
    /// <summary>
    /// Registers Page_Load for the Load event, which ASP.NET raises during the page life cycle.
    /// </summary>
    public FavouritesNodes_MyDocuments() {
        this.Load += new EventHandler(this.Page_Load);
    }
    
    protected virtual Controls_Documents NodalDisplayArea {
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        get {
            return this._NodalDisplayArea;
        }
        // Synchronized makes the setter lock the page instance while assigning, so concurrent sets
        // run one at a time; the getter takes no lock.
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._NodalDisplayArea = value;
        }
    }
    
    protected virtual System.Web.UI.HtmlControls.HtmlInputHidden hdnNodeID {
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        get {
            return this._hdnNodeID;
        }
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._hdnNodeID = value;
        }
    }
    
    
    
    /// <summary>
    /// The handler is empty, so this page sets nothing of its own on load.
    /// </summary>
    protected void Page_Load(object sender, System.EventArgs e) {
    }
}

/// <summary>
/// The FavouritesNodes/MyAlerts.aspx page: the signed-in user's alerts.
/// </summary>
public class FavouritesNodes_MyAlerts : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState {
    /// <summary>
    /// MyAlerts has no constructor and no Load handler, so its code-behind runs nothing of its own;
    /// it only exposes the alerts control and the hidden field.
    /// </summary>
    [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("NodalDisplayArea")]
    private Controls_Alerts _NodalDisplayArea;
    
    [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("hdnNodeID")]
    private System.Web.UI.HtmlControls.HtmlInputHidden _hdnNodeID;
    
    protected virtual Controls_Alerts NodalDisplayArea {
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        get {
            return this._NodalDisplayArea;
        }
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._NodalDisplayArea = value;
        }
    }
    
    protected virtual System.Web.UI.HtmlControls.HtmlInputHidden hdnNodeID {
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        get {
            return this._hdnNodeID;
        }
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._hdnNodeID = value;
        }
    }
    
    
}

/// <summary>
/// The FavouritesNodes/MyAction.aspx page: the node's name and the nodes the signed-in user controls.
/// </summary>
public class FavouritesNodes_MyAction : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState {
    [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("sNodeName")]
    private System.Web.UI.HtmlControls.HtmlGenericControl _sNodeName;
    
    [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("NodalDisplayArea")]
    private Controls_Nodes _NodalDisplayArea;
    
    [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("hdnNodeID")]
    private System.Web.UI.HtmlControls.HtmlInputHidden _hdnNodeID;
    
    /// <summary>
    /// Created only when a Nodal_Id is given, and used just for the description lookup.
    /// </summary>
    private MM_Nodes.Nodes oNodes;
    
    /// <summary>
    /// The parsed node id from the query string; it keeps its default 0 when Nodal_Id is empty.
    /// </summary>
    private int Nodal_Id;
    
    /// <summary>
    /// Set from the login name, so that name must be an integer string.
    /// </summary>
    private int UserID;
    
    private string Provider;
    
    private string Connection;
    
    /// <summary>
    /// Wires Error as well as Load, so an exception that escapes Page_Load reaches Page_Error.
    /// </summary>
    public FavouritesNodes_MyAction() {
        this.Error += new EventHandler(this.Page_Error);
        this.Load += new EventHandler(this.Page_Load);
    }
    
    protected virtual System.Web.UI.HtmlControls.HtmlGenericControl sNodeName {
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        get {
            return this._sNodeName;
        }
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._sNodeName = value;
        }
    }
    
    protected virtual Controls_Nodes NodalDisplayArea {
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        get {
            return this._NodalDisplayArea;
        }
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._NodalDisplayArea = value;
        }
    }
    
    protected virtual System.Web.UI.HtmlControls.HtmlInputHidden hdnNodeID {
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        get {
            return this._hdnNodeID;
        }
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._hdnNodeID = value;
        }
    }
    
    
    
    protected void Page_Load(object sender, System.EventArgs e) {
        // Identity.Name is parsed as an integer; a non-numeric name throws here, and the page's
        // Error handler takes over.
        this.UserID = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(this.Page.User.Identity.Name);
        // The provider and connection string come from appSettings and are passed straight to the
        // Nodes constructor below.
        this.Provider = System.Configuration.ConfigurationManager.AppSettings["Provider"];
        this.Connection = System.Configuration.ConfigurationManager.AppSettings["ConnectionString"];
        // Id 0 is labelled "General" first; the lookup below may still overwrite that label with a
        // stored description.
        if ((Microsoft.VisualBasic.CompilerServices.Conversions.ToDouble(this.Request.QueryString["Nodal_Id"]) == 0)) {
            this.sNodeName.InnerText = "General";
        }
        // CompareString treats a null string as equal to "", so a missing or empty Nodal_Id skips
        // the lookup, the session write and the hidden field. For example, "?Nodal_Id=7" runs this
        // block with Nodal_Id set to 7.
        if ((Microsoft.VisualBasic.CompilerServices.Operators.CompareString(this.Request.QueryString["Nodal_Id"], "", false) != 0)) {
            this.Nodal_Id = Microsoft.VisualBasic.CompilerServices.Conversions.ToInteger(this.Request.QueryString["Nodal_Id"]);
            // Session keeps the query text as sent, while the hidden field gets the parsed
            // number's text: "012" stores "012" in session and "12" in hdnNodeID.
            this.Session["NodalID"] = this.Request.QueryString["Nodal_Id"];
            this.hdnNodeID.Value = Microsoft.VisualBasic.CompilerServices.Conversions.ToString(this.Nodal_Id);
            // A new Nodes object is built on each request from the two settings read above.
            this.oNodes = new MM_Nodes.Nodes(this.Provider, this.Connection);
            // A null reader leaves the label untouched, the same as a reader with no row.
            IDataReader rec = this.oNodes.GetNodalDisplayInformationforNode(this.Nodal_Id);
            if ((rec != null)) {
                try {
                    // No row or a DBNull description leaves whatever text was set before:
                    // "General" for id 0, otherwise the markup's own text.
                    if (rec.Read() && !Microsoft.VisualBasic.Information.IsDBNull(rec["Node_Desc"])) {
                        this.sNodeName.InnerText = rec["Node_Desc"].ToString();
                    }
                }
                finally {
                    // The finally block closes the reader even when Read or the column access
                    // throws.
                    rec.Close();
                }
            }
        }
    }
    
    /// <summary>
    /// Runs for any unhandled exception on this page. The session is abandoned first, so the user
    /// starts a new one, and then the browser goes to the shared exception page.
    /// </summary>
    protected void Page_Error(object sender, System.EventArgs e) {
        this.Session.Abandon();
        // The path is relative to the FavouritesNodes folder. Redirect with only a URL also ends
        // the current response.
        this.Response.Redirect("../External/Exception.aspx");
    }
}

/// <summary>
/// The FavouritesNodes/MyInformation.aspx page: the signed-in user's data tables.
/// </summary>
public class FavouritesNodes_MyInformation : System.Web.UI.Page, System.Web.SessionState.IRequiresSessionState {
    [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("NodalDisplayArea")]
    private Controls_MyData _NodalDisplayArea;
    
    [System.Runtime.CompilerServices.AccessedThroughPropertyAttribute("hdnNodeID")]
    private System.Web.UI.HtmlControls.HtmlInputHidden _hdnNodeID;
    
    /// <summary>
    /// Like MyAlerts, MyInformation has no load logic, so these properties are its whole
    /// code-behind.
    /// </summary>
    protected virtual Controls_MyData NodalDisplayArea {
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        get {
            return this._NodalDisplayArea;
        }
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._NodalDisplayArea = value;
        }
    }
    
    protected virtual System.Web.UI.HtmlControls.HtmlInputHidden hdnNodeID {
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        get {
            return this._hdnNodeID;
        }
        [System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
        set {
            this._hdnNodeID = value;
        }
    }
    
    
}
