''' <summary>
''' Joins the library as the program does: the database on SQLite, the tests' own Languages.xml.
''' </summary>
Friend Module TestSetup
    Friend Const FormId As String = "txt_ZhiBan_ZhiBanTests_FrmTest_FrmTest"
    Friend ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    Sub Start(Optional ByVal culture As String = "en-US")
        If Program.g_Data Is Nothing Then
            Dim dbFile As String = IO.Path.Combine(Folder, "test.db")
            IO.File.Delete(dbFile)
            Program.g_Data = New TELLEVAN.DataBase.DataBase("Data Source=" & dbFile)
            Program.g_Data.GetDataTable("create table sb_Department (ID integer primary key, Name text, [en-US] text, [ru-RU] text);" &
                "insert into sb_Department values (1, '办公室', 'Office', null);" &
                "insert into sb_Department values (2, '财务部', 'Finance', 'Финансы');" &
                "insert into sb_Department values (3, null, null, null);")
        End If
        Program.InitialCultureResources(culture, "zh-CN")
    End Sub

    ''' <summary>
    ''' Starts the library anew in a domain of its own on the given config file, as the program's
    ''' next start would, and gives the culture name and the need-to-translate flag it comes to.
    ''' </summary>
    Function NextStart(ByVal configFile As String) As String
        Dim setup As New AppDomainSetup With {.ApplicationBase = Folder, .ConfigurationFile = configFile}
        Dim domain As AppDomain = AppDomain.CreateDomain("NextStart", Nothing, setup)
        Try
            domain.DoCallBack(AddressOf InitialResourcesThere)
            Return CStr(domain.GetData("result"))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function

    Private Sub InitialResourcesThere()
        Program.InitialResources()
        AppDomain.CurrentDomain.SetData("result", Program.GetCultureName() & " " & Program.NeedChangeLanguage())
    End Sub

    Function Departments() As DataTable
        Return Program.g_Data.GetDataTable("select ID, Name from sb_Department")
    End Function

    ''' <summary>A combo bound as a form binds it, to the given department IDs.</summary>
    Function DepartmentCombo(ByVal ParamArray ids() As Integer) As ComboBox
        Dim dt As New DataTable
        dt.Columns.Add("ID", GetType(Integer))
        dt.Columns.Add("Name")
        For Each id As Integer In ids
            dt.Rows.Add(id, "?")
        Next
        Dim cmb As New ComboBox With {.BindingContext = New BindingContext, .ValueMember = "ID", .DisplayMember = "Name"}
        cmb.DataSource = dt
        Return cmb
    End Function

    Function Items(ByVal cmb As ComboBox) As String()
        Return cmb.Items.Cast(Of Object).Select(Function(item) cmb.GetItemText(item)).ToArray()
    End Function

    ''' <summary>A file of the output folder, removed so that an extraction starts it anew.</summary>
    Function NewFile(ByVal name As String) As String
        Dim path As String = IO.Path.Combine(Folder, name)
        IO.File.Delete(path)
        Return path
    End Function

    ''' <summary>Extracts the form's texts, reading the file anew, and gives the file as saved.</summary>
    Function ExtractForm(ByVal frm As FrmTest) As XmlDocument
        AllOverCtl.XmlDoc = Nothing
        AllOverCtl.GetInfo(frm)
        Return Saved(AllOverCtl.FileName)
    End Function

    Function ExtractTable() As XmlDocument
        AllOverDataBase.XmlDoc = Nothing
        AllOverDataBase.GetInfo("ID", "sb_Department", "Name")
        Return Saved(AllOverDataBase.FileName)
    End Function

    Function Saved(ByVal fileName As String) As XmlDocument
        Dim doc As New XmlDocument
        doc.Load(fileName)
        Return doc
    End Function

    Function Attr(ByVal doc As XmlDocument, ByVal id As String, Optional ByVal name As String = "TextZh") As String
        Return doc.SelectSingleNode("//*[@ID='" & id & "']/@" & name).Value
    End Function
End Module
