' Holds application-wide shared state: a table of message sources loaded from an XML application
' context, the current and default cultures, and a list of open forms. InitialResources or
' InitialCultureResources must run before GetMessage can return anything but "Not Found", since
' the table is Nothing until then. SetCulture updates the current culture and the shared
' g_CurrentCultureName, and when the name changes it refreshes the text of every visible
' registered form. Forms register through AddForm and RemoveForm, FindForm finds one by its menu
' Tag, and ResetColumnNames relabels grid column captions through GetMessage.
Imports TELLEVAN.DataBase
Imports TELLEVAN.Context.Support
Imports TELLEVAN.CommonClass.ModCommonVariable


Public Class Program

#Region "Property"
    ''' <summary>
    ''' Registered forms, which FindForm and ResetText_AllForms iterate; entries are added and
    ''' removed only through AddForm and RemoveForm.
    ''' </summary>
    Private Shared m_FormArrayList As New ArrayList
    Private Shared m_CultureName As String = Nothing            ' 当前语言文化名称
    ''' <summary>
    ''' Keyed by section name: "ZhiBan" holds the context itself, and the other keys hold the
    ''' message sources it creates.
    ''' </summary>
    Private Shared m_ht_Resources As Hashtable                  ' 所有的资源文件

    Public Shared g_Data As DataBase                            ' 数据库访问对象
    Public Shared m_bNeedChangeLanguage As Boolean              ' 是否需要切换语言
    Public Shared g_Culture_Current As System.Globalization.CultureInfo     ' 当前语言文化
    Public Shared g_Culture_Default As System.Globalization.CultureInfo     ' 默认语言文化
#End Region

#Region "配置相关"
    ''' <summary>
    ''' Rebuilds the table from scratch on each call and reads both culture names from the app
    ''' settings "CultrueInfo" and "CultrueInfo_Default".
    ''' </summary>
    Public Shared Sub InitialResources()
        ' 初始化所有的资源文件
        m_ht_Resources = New Hashtable
        Dim ctx As XmlApplicationContext = Nothing
        ctx = New XmlApplicationContext("Config/Languages.xml")
        m_ht_Resources.Add("ZhiBan", ctx)

        ' 基础设置
        m_ht_Resources.Add("BaseSetup", ctx.GetObject("messageSource_BaseSetup"))
        m_ht_Resources.Add("MsgBox", ctx.GetObject("messageSource_MsgBox"))

        Dim strCultureInfo As String = System.Configuration.ConfigurationManager.AppSettings.Item("CultrueInfo")
        SetCulture(strCultureInfo)

        ' ----------------------------------------------------
        Dim strCultureInfo_def As String = System.Configuration.ConfigurationManager.AppSettings.Item("CultrueInfo_Default")
        ' No Try surrounds this, so an unknown or missing default culture name raises here.
        g_Culture_Default = New System.Globalization.CultureInfo(strCultureInfo_def)

        ' SetCulture has already forced the flag True, so this reset makes the final value depend
        ' only on the test below: current "zh-CN" with default "en-US" gives True, and both
        ' "zh-CN" gives False.
        m_bNeedChangeLanguage = False
        ' 如果当前和默认都是中文，则不需要切换语言
        If (strCultureInfo <> "zh-CN" Or strCultureInfo_def <> "zh-CN") Then
            m_bNeedChangeLanguage = True
        End If
    End Sub
    ''' <summary>
    ''' Same table setup as InitialResources, but the culture names come from the arguments and the
    ''' flag SetCulture set to True is left as it is.
    ''' </summary>
    Public Shared Sub InitialCultureResources(ByVal cultureName As String, ByVal defCulName As String)
        ' 初始化所有的资源文件
        m_ht_Resources = New Hashtable
        Dim ctx As XmlApplicationContext = Nothing
        ctx = New XmlApplicationContext("Config/Languages.xml")
        m_ht_Resources.Add("ZhiBan", ctx)

        ' 基础设置
        m_ht_Resources.Add("BaseSetup", ctx.GetObject("messageSource_BaseSetup"))
        m_ht_Resources.Add("MsgBox", ctx.GetObject("messageSource_MsgBox"))

        SetCulture(cultureName)

        g_Culture_Default = New System.Globalization.CultureInfo(defCulName)
    End Sub

    Public Shared Sub SetCulture(ByVal cultureName As String)
        ' 设置当前区域文化
        Dim tempCulName_Before As String = m_CultureName
        Try
            ' A Nothing or empty argument keeps the earlier name, and only when no name was ever
            ' set does it fall back to the app setting.
            If (Not cultureName Is Nothing) And cultureName <> "" Then
                m_CultureName = cultureName
            ElseIf m_CultureName Is Nothing Then
                m_CultureName = System.Configuration.ConfigurationManager.AppSettings.Item("CultrueInfo")
            End If
            g_Culture_Current = New System.Globalization.CultureInfo(m_CultureName)
        Catch
            ' An invalid name falls back to the thread's culture, yet m_CultureName keeps the
            ' invalid string, and that is what GetCultureName and g_CurrentCultureName report.
            g_Culture_Current = System.Globalization.CultureInfo.CurrentCulture
        End Try

        g_CurrentCultureName = m_CultureName

        m_bNeedChangeLanguage = True
        ' Compares with the argument, not the resolved name: passing "" after "en-US" still
        ' refreshes the forms, and a first call with "zh-CN" refreshes them too, since Nothing
        ' compares equal to "".
        If tempCulName_Before <> cultureName Then
            ResetText_AllForms()
        End If
    End Sub
    Public Shared Function GetCultureName() As String
        Return m_CultureName
    End Function

    Public Shared Function NeedChangeLanguage() As Boolean
        Return m_bNeedChangeLanguage
    End Function
    ''' <summary>
    ''' The saved name is what InitialResources reads on the next start.
    ''' </summary>
    Public Shared Sub SetAsDefaultLanguage()
        ' 把当前语言设置成默认语言
        ClsAppSettings.SaveAppsetting("CultrueInfo", m_CultureName)
    End Sub

    ''' <summary>
    ''' The text of key in the section's resource, in the current culture, else in the default one.
    ''' "Not Found" when neither has a text or the section is not registered. Parameters fill {0},
    ''' {1} ... as String.Format does.
    ''' </summary>
    Public Shared Function GetMessage(ByVal key As String, ByVal section As String, ByVal ParamArray parameters() As Object) As String
        Dim source As TELLEVAN.Context.IMessageSource = Nothing
        ' A section missing from the Hashtable gives Nothing, so it ends as "Not Found".
        If Not m_ht_Resources Is Nothing Then source = m_ht_Resources(section)
        If source Is Nothing Then Return "Not Found"
        Dim strText As String = source.GetMessage(key, g_Culture_Current)
        If strText Is Nothing And Not g_Culture_Default Is Nothing Then strText = source.GetMessage(key, g_Culture_Default)
        If strText Is Nothing Then Return "Not Found"
        ' With text "Saved {0} rows" and parameter 5, the result is "Saved 5 rows"; with no
        ' parameters, literal braces pass through unformatted.
        If parameters.Length > 0 Then strText = String.Format(strText, parameters)
        Return strText
    End Function
    ''' <summary>
    ''' Looks the key up in section "BaseSetup", and in section assemblyName where BaseSetup has no
    ''' text for it.
    ''' </summary>
    Public Shared Function GetBaseSetup(ByVal key As String, ByVal assemblyName As String, ByVal ParamArray parameters() As Object) As String
        Dim strText As String = GetMessage(key, "BaseSetup", parameters)
        ' The sentinel string is the only signal of a miss, so a stored text equal to "Not Found"
        ' also triggers the second lookup.
        If strText = "Not Found" Then strText = GetMessage(key, assemblyName, parameters)
        Return strText
    End Function
#End Region

#Region " 窗口管理 2009-04-20 "
    Public Shared Sub AddForm(ByRef form As System.Windows.Forms.Form)
        m_FormArrayList.Add(form)
    End Sub

    Public Shared Sub RemoveForm(ByRef form As System.Windows.Forms.Form)
        m_FormArrayList.Remove(form)
    End Sub

    ''' <summary>
    ''' A form matches by the same MenuItem instance, or else by an equal ClassName and Parameters;
    ''' forms with no Tag are skipped.
    ''' </summary>
    Public Shared Function FindForm(ByRef clickedMenu As TELLEVAN.Windows.Forms.MenuItem) As Form
        ' 如果已经打开，则应该置前
        For Each f As Form In m_FormArrayList
            ' 如果是通过工具栏按钮进入的，则比较是否是同一个菜单
            If f.Tag Is Nothing Then
                Continue For
            End If
            If f.Tag Is clickedMenu Then
                Return f
            End If

            Dim tempMenu As TELLEVAN.Windows.Forms.MenuItem = CType(f.Tag, TELLEVAN.Windows.Forms.MenuItem)
            If tempMenu.ClassName = clickedMenu.ClassName And tempMenu.Parameters = clickedMenu.Parameters Then
                Return f
            End If
        Next f

        Return Nothing
    End Function

    ''' <summary>
    ''' Hidden forms are skipped and keep their old text.
    ''' </summary>
    Private Shared Sub ResetText_AllForms()
        For i As Integer = 0 To m_FormArrayList.Count - 1
            If CType(m_FormArrayList(i), Form).Visible Then
                CType(m_FormArrayList(i), Form).ResetText()
            End If
        Next i
    End Sub
#End Region

    Public Shared Sub ResetColumnNames(ByRef c As MyC1FlexGrid, ByVal frm As TELLEVAN.Windows.Forms.Form)
        Dim strAsmName As String = frm.AssemblyName
        ' For assembly "Sales" and form type "App.Forms.FrmOrder" named "FrmOrder", this gives
        ' "txt_Sales_App_Forms_FrmOrder_FrmOrder".
        Dim frmName As String = "txt_" & strAsmName & "_" & frm.GetType.FullName.Replace(".", "_") & "_" & frm.Name
        Try
            For Each tempControl As Control In frm.Controls
                Dim tempControlType As String = tempControl.GetType.Name
                Dim tempControlBaseType As String = tempControl.GetType.BaseType.Name
                If tempControlType = "TabControl" OrElse tempControlBaseType = "UserControl" Then
                    For Each c1 As Control In tempControl.Controls
                        SetGridInfo(c, c1, frmName & "_" & tempControl.Name, strAsmName)
                    Next
                End If
                SetGridInfo(c, tempControl, frmName, strAsmName)
            Next

            If GetCultureName() = "ru-RU" Then
                c.Font = New Drawing.Font("Microsoft NeoGothic", 9, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
                c.Styles.Normal.Font = New Drawing.Font("Microsoft NeoGothic", 9, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Descends recursively, adding each container's name to the key; a grid "grdMain" in panel
    ''' "pnlTop" with column "Qty" gives frmName_pnlTop_grdMain_Qty, looked up in section
    ''' assemblyName.
    ''' </summary>
    Private Shared Sub SetGridInfo(ByRef c As MyC1FlexGrid, ByRef ctl As Control, ByVal key As String, ByVal assemblyName As String)
        If c Is ctl Then
            Dim strKey As String = ""
            Dim rtnStr As String = ""
            Dim colCount As Integer = c.Cols.Count
            For i As Integer = 0 To colCount - 1
                strKey = key & "_" & c.Name & "_" & c.Cols(i).Name
                rtnStr = GetMessage(strKey, assemblyName)
                ' Missing or empty texts leave the designed caption in place.
                If rtnStr <> "" And rtnStr <> "Not Found" Then
                    c.Cols(i).Caption = rtnStr
                End If
            Next
        Else
            For Each tempCtl As Control In ctl.Controls
                SetGridInfo(c, tempCtl, key & "_" & ctl.Name, assemblyName)
            Next
        End If
    End Sub

End Class
