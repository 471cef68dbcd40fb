''' <summary>One test for each job of the library, through the calls the program makes.</summary>
Public Class JobTests

    ''' <summary>
    ''' InitialResources reads the config file; the test expects en-US current and zh-CN default, so
    ''' translation is needed.
    ''' </summary>
    <Fact> Sub Job01_LoadsTheLanguageResources()
        Program.InitialResources()
        Assert.Equal("en-US", Program.GetCultureName())
        Assert.Equal("zh-CN", Program.g_Culture_Default.Name)
        Assert.True(Program.NeedChangeLanguage())
        Assert.Equal("Test form", Program.GetMessage(FormId, "ZhiBan"))
    End Sub

    <Fact> Sub Job02_SwitchesTheLanguage()
        Start()
        ' hidden is only passed to AddForm and never shown; the check at the end expects its label
        ' to keep the Chinese text.
        Using shown As New FrmTest, hidden As New FrmTest
            shown.Show()
            Program.AddForm(hidden)
            Program.SetCulture("ru-RU")
            Assert.Equal("ru-RU", Program.g_Culture_Current.Name)
            ' SetCulture also copies the name into the common variable.
            Assert.Equal("ru-RU", TELLEVAN.CommonClass.g_CurrentCultureName)
            Assert.True(Program.NeedChangeLanguage())
            Assert.Equal("Метка", shown.Label1.Text)
            Assert.Equal("标签", hidden.Label1.Text)
        End Using
    End Sub

    <Fact> Sub Job03_KeepsTheLanguageForTheNextStart()
        Start("ru-RU")
        Try
            Program.SetAsDefaultLanguage()
            ' NextStart reruns InitialResources in a fresh domain on the same config file, proving
            ' the stored culture and flag survive.
            Assert.Equal("ru-RU True", NextStart(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile))
        Finally
            ' Puts en-US back so later tests start from the same config.
            ClsAppSettings.SaveAppsetting("CultrueInfo", "en-US")
        End Try
    End Sub

    <Fact> Sub Job04_ReadsSavesAndRemovesASetting()
        ' An unset key reads as "", not Nothing; the second save overwrites the first.
        Assert.Equal("", ClsAppSettings.GetAppsetting("Job4"))
        Assert.True(ClsAppSettings.SaveAppsetting("Job4", "a"))
        Assert.True(ClsAppSettings.SaveAppsetting("Job4", "b"))
        Assert.Equal("b", ClsAppSettings.GetAppsetting("Job4"))
        Assert.True(ClsAppSettings.RemoveAppsetting("Job4"))
        Assert.Equal("", ClsAppSettings.GetAppsetting("Job4"))
    End Sub

    <Fact> Sub Job05_LooksUpTexts()
        Start()
        Using frm As New FrmTest
            ' Key, then section, then the value that fills the message.
            Assert.Equal("Hello, Tom", Program.GetMessage("msg_Hello", "MsgBox", "Tom"))
            Assert.Equal("Roster 7", frm.GetBaseSetup("bs_Title", 7))
            Assert.Equal("Test form", frm.GetMessage(FormId))
            Assert.Equal("Hello, Ann", frm.GetMsg("msg_Hello", "Ann"))
            ' A key expected from the assembly's own section rather than the shared one.
            Assert.Equal("From the assembly", frm.GetBaseSetup("txt_AssemblyOnly"))
        End Using
    End Sub

    <Fact> Sub Job06_TranslatesAFormOnLoad()
        Start("ru-RU")
        Using frm As New FrmTest
            ' Bound before Show, so the columns exist when Load translates them.
            frm.Grid1.DataSource = Departments()
            frm.Show()
            Assert.Equal("Тест", frm.Text)
            Assert.Equal("Метка", frm.Label1.Text)
            ' The font size changes under ru-RU; RuleTests expects it unchanged under en-US.
            Assert.Equal(9.0F, frm.Label1.Font.Size)
            Assert.Equal("Страница", frm.TabPage1.Text)
            Assert.Equal("Внутри", frm.UserControl1.Label3.Text)
            Assert.Equal("Сохранить", frm.ToolBar1.Buttons(0).Text)
            Assert.Equal("№", frm.Grid1.Cols(0).Caption)
            Assert.Equal("Копировать", frm.mnuCopy.Text)
            Assert.Equal("Вставить", frm.ContextMenuStrip1.Items(1).Text)
            ' A grid bound to a view is left as it is, and the controls after it are still translated.
            frm.Grid1.DataSource = Departments().DefaultView
            frm.UserControl1.Label3.Text = "内部"
            ' Reruns the translation on an already loaded form; Label3 is reset first so the check
            ' proves it was translated again.
            frm.ResetText()
            Assert.Equal("Внутри", frm.UserControl1.Label3.Text)
        End Using
    End Sub

    <Fact> Sub Job07_KeepsTheListOfOpenForms()
        Start()
        Dim menu As New TELLEVAN.Windows.Forms.MenuItem With {.ClassName = "FrmTest", .Parameters = "1"}
        ' The Tag links the form to the menu item that FindForm matches.
        Dim frm As New FrmTest With {.Tag = menu}
        frm.Show()
        Assert.Same(frm, Program.FindForm(menu))
        ' Closing must drop the form from the list.
        frm.Close()
        Assert.Null(Program.FindForm(menu))
    End Sub

    <Fact> Sub Job08_ExtractsAFormsTexts()
        Start()
        ' Deleting the file makes the extraction start from an empty file.
        AllOverCtl.FileName = NewFile("controlInfo.xml")
        Using frm As New FrmTest
            frm.Grid1.DataSource = Departments()
            Dim doc As XmlDocument = ExtractForm(frm)
            Assert.Equal("测试窗口", Attr(doc, FormId))
            Assert.Equal("标签", Attr(doc, FormId & "_Label1"))
            Assert.Equal("内部", Attr(doc, FormId & "_UserControl1_Label3"))
            ' Toolbar buttons are keyed by index, with the tooltip in TipZh.
            Assert.Equal("保存数据", Attr(doc, FormId & "_ToolBar1_0", "TipZh"))
            ' The column ID joins each container's name and the column name, with the column name
            ' as its text.
            Assert.Equal("ID", Attr(doc, FormId & "_TabControl1_TabPage1_Grid1_ID"))
            ' The menu item's ID sits directly under the form.
            Assert.Equal("复制", Attr(doc, FormId & "_mnuCopy"))
            Assert.Equal("粘贴", Attr(doc, FormId & "_tsmPaste"))
        End Using
    End Sub

    <Fact> Sub Job09_ExtractsATablesTexts()
        Start()
        AllOverDataBase.FileName = NewFile("DataBaseInfo.xml")
        Dim doc As XmlDocument = ExtractTable()
        ' Row IDs add the key column and key value to the table's ID; row 3 has a null Name, which
        ' is stored as "".
        Assert.Equal("sb_Department", Attr(doc, "txt_ZhiBan_dbZhiban_sb_Department"))
        Assert.Equal("财务部", Attr(doc, "txt_ZhiBan_dbZhiban_sb_Department_ID_2"))
        Assert.Equal("", Attr(doc, "txt_ZhiBan_dbZhiban_sb_Department_ID_3"))
    End Sub

    <Fact> Sub Job10_TranslatesGridColumnCaptions()
        Start()
        Using frm As New FrmTest
            frm.Grid1.DataSource = Departments()
            ' Program's overload takes the grid and the form; the form's own method at 419 takes
            ' only the grid.
            Program.ResetColumnNames(frm.Grid1, frm)
            Assert.Equal("No.", frm.Grid1.Cols(0).Caption)
            ' Rebinding rebuilds the columns with their plain names, so the second call starts
            ' again from "ID".
            frm.Grid1.DataSource = Departments()
            frm.ResetColumnNames(frm.Grid1)
            ' Name has no translation, so it keeps its column name.
            Assert.Equal({"No.", "Name"}, frm.Grid1.Cols.Select(Function(col) col.Caption))
        End Using
    End Sub

    <Fact> Sub Job11_RelabelsAComboFromTheDatabase()
        Start()
        ' Bound in the order ID 2 then ID 1.
        Dim cmb As ComboBox = DepartmentCombo(2, 1)
        ZhiBanCommon.Form.ResetComboBox(cmb)
        ' The expected order is ID 1 then ID 2, not the bound order.
        Assert.Equal({"Office", "Finance"}, Items(cmb))
        ZhiBanCommon.Form.ResetComboBox_x(cmb)
        Assert.Equal({"", "Finance", "Office"}, Items(cmb))
        ' ResetComboBox_x adds a blank first item whose ID is "x".
        Assert.Equal("x", CStr(cmb.Items(0)("ID")))
    End Sub
End Class
