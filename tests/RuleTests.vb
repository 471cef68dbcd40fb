''' <summary>The rules and branches that the jobs rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' An empty name must not replace the stored culture.
    ''' </summary>
    <Fact> Sub SetCulture_KeepsTheStoredCultureForAnEmptyName()
        Start("ru-RU")
        Program.SetCulture("")
        Assert.Equal("ru-RU", Program.GetCultureName())
        ' Nothing is treated like "".
        Program.SetCulture(Nothing)
        Assert.Equal("ru-RU", Program.g_Culture_Current.Name)
    End Sub

    <Fact> Sub InitialResources_NeedsNoTranslationOnlyWhenBothCulturesAreChinese()
        ' No translation is needed only when the current and default cultures are both zh-CN.
        Assert.Equal("zh-CN False", NextStart(ConfigFile("zh-CN", "zh-CN")))
        Assert.Equal("zh-CN True", NextStart(ConfigFile("zh-CN", "en-US")))
    End Sub

    <Fact> Sub GetMessage_FallsBackToTheDefaultCultureThenNotFound()
        Start()
        ' A key with text only in the default culture gives that text; a missing key or section
        ' gives "Not Found".
        Assert.Equal("仅默认", Program.GetMessage("msg_OnlyDefault", "MsgBox"))
        Assert.Equal("Not Found", Program.GetMessage("msg_Missing", "MsgBox"))
        Assert.Equal("Not Found", Program.GetMessage("msg_Hello", "NoSuchSection"))
        Assert.Equal("Not Found", Program.GetBaseSetup("msg_Missing", "ZhiBan"))
    End Sub

    <Fact> Sub SetInfo_KeepsUntranslatedTextsAndSkipsInputControls()
        Start()
        Using frm As New FrmTest
            ' Called directly under en-US: a label without a translation keeps its text, the
            ' second toolbar button gets its English text, input controls are untouched, and the
            ' font size stays.
            AllOverCtl.SetInfo(frm)
            Assert.Equal("未译", frm.Label2.Text)
            Assert.Equal("Close", frm.ToolBar1.Buttons(1).Text)
            Assert.Equal("文本", frm.TextBox1.Text)
            Assert.Equal("", frm.ComboBox1.Text)
            Assert.NotEqual(9.0F, frm.Label1.Font.Size)
        End Using
    End Sub

    <Fact> Sub GetInfo_RerunKeepsTheTranslationsEntered()
        Start()
        AllOverCtl.FileName = NewFile("controlInfo.xml")
        AllOverDataBase.FileName = NewFile("DataBaseInfo.xml")
        Dim labelId As String = FormId & "_Label1"
        Dim rowId As String = "txt_ZhiBan_dbZhiban_sb_Department_ID_1"
        Using frm As New FrmTest
            Dim doc As XmlDocument = ExtractForm(frm)
            ' TextBox1 must get no entry at all.
            Assert.Null(doc.SelectSingleNode("//*[@ID='" & FormId & "_TextBox1']"))
            ' Enters a translation by hand as a translator would, then changes the source text.
            doc.SelectSingleNode("//*[@ID='" & labelId & "']/@TextX").Value = "Label"
            doc.Save(AllOverCtl.FileName)
            frm.Label1.Text = "新标签"
            doc = ExtractForm(frm)
            ' The rerun keeps TextX but refreshes TextZh from the form.
            Assert.Equal("Label", Attr(doc, labelId, "TextX"))
            Assert.Equal("新标签", Attr(doc, labelId))
        End Using
        Dim table As XmlDocument = ExtractTable()
        ' The same rule holds for table rows.
        table.SelectSingleNode("//*[@ID='" & rowId & "']/@TextX").Value = "Office"
        table.Save(AllOverDataBase.FileName)
        Assert.Equal("Office", Attr(ExtractTable(), rowId, "TextX"))
    End Sub

    <Fact> Sub FindForm_MatchesAnEqualItemOrNothing()
        Start()
        Dim opened As New TELLEVAN.Windows.Forms.MenuItem With {.ClassName = "FrmTest", .Parameters = "1"}
        ' The untagged form must be passed over, and an equal but distinct menu item must match.
        Using untagged As New FrmTest, frm As New FrmTest With {.Tag = opened}
            untagged.Show()
            frm.Show()
            Assert.Same(frm, Program.FindForm(New TELLEVAN.Windows.Forms.MenuItem With {.ClassName = "FrmTest", .Parameters = "1"}))
            Assert.Null(Program.FindForm(New TELLEVAN.Windows.Forms.MenuItem With {.ClassName = "FrmTest", .Parameters = "2"}))
        End Using
    End Sub

    <Fact> Sub ResetComboBox_DropsMissingValuesAndFallsBackToTheName()
        Start("ru-RU")
        ' ID 99 has no row, so it is dropped; ID 1 has no ru-RU text, so it falls back to Name.
        Dim cmb As ComboBox = DepartmentCombo(1, 99)
        ZhiBanCommon.Form.ResetComboBox(cmb)
        Assert.Equal({"办公室"}, Items(cmb))
    End Sub

    ''' <summary>
    ''' Writes a minimal config with both culture keys for NextStart to start on.
    ''' </summary>
    Private Function ConfigFile(ByVal culture As String, ByVal defaultCulture As String) As String
        Dim path As String = IO.Path.Combine(Folder, culture & "_" & defaultCulture & ".config")
        IO.File.WriteAllText(path, "<configuration><appSettings><add key=""CultrueInfo"" value=""" & culture &
            """/><add key=""CultrueInfo_Default"" value=""" & defaultCulture & """/></appSettings></configuration>")
        Return path
    End Function
End Class
