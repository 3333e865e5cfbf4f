''' <summary>
''' Stand-in for UpdateWebConfig.exe of the install kit: writes the database settings the installer
''' put in the registry (HKLM\SOFTWARE\ValriVan\Lanmetec) into the site's web.config, appSettings
''' Provider (DB_PROVIDER) and ConnectionString (DB_SERVER, DB_DATABASE, DB_USERNAME, DB_PASSWORD).
''' The web.config is the first argument, else Web/web.config under the current folder.
''' </summary>
Module UpdateWebConfig
    Private Const MM_REG_PATH As String = "HKEY_LOCAL_MACHINE\SOFTWARE\ValriVan\Lanmetec"

    Sub Main(ByVal args() As String)
        Dim path As String = If(args.Length > 0, args(0), IO.Path.Combine("Web", "web.config"))
        Dim doc As New XmlDocument
        doc.Load(path)
        SetSetting(doc, "Provider", Value("DB_PROVIDER"))
        SetSetting(doc, "ConnectionString", "Data Source=" & Value("DB_SERVER") & ";Initial Catalog=" & Value("DB_DATABASE") & ";User ID=" & Value("DB_USERNAME") & ";Password=" & Value("DB_PASSWORD"))
        doc.Save(path)
    End Sub

    Private Function Value(ByVal name As String) As String
        Return CStr(Registry.GetValue(MM_REG_PATH, name, ""))
    End Function

    Private Sub SetSetting(ByVal doc As XmlDocument, ByVal key As String, ByVal value As String)
        Dim add As XmlElement = CType(doc.SelectSingleNode("/configuration/appSettings/add[@key='" & key & "']"), XmlElement)
        add.SetAttribute("value", value)
    End Sub
End Module
