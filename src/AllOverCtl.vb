' Records the visible text of a Windows Forms form, its controls and its context menus into a
' shared XML file, and later writes looked-up text back into the same kind of form. GetInfo walks
' the form tree through GetControlInfo and the two menu helpers, and each item gets an ID built
' from the assembly name, the form type, the form name and the chain of control names. AddNode
' then inserts or updates a Control element for that ID, and GetInfo saves the file at the end.
' SetInfo walks the same tree with the same ID rules, but asks Program.GetMessage for each ID
' instead of touching the XML. The XML document lives in one shared field, so every form writes
' into the same file, and the ID rules of both halves must stay in step for lookups to match.
Imports System.Xml
Imports System.IO
Imports System.Reflection
Public Class AllOverCtl

    ''' <summary>
    ''' XPath to the root element. A new file gets a root element named by this string with the
    ''' leading "//" removed, so "//MultiLanguage" yields a root element MultiLanguage. Both uses
    ''' change together.
    ''' </summary>
    Private Shared m_strRootPath As String = "//MultiLanguage"
    ''' <summary>
    ''' Stays Nothing until it is assigned or FileName is first read.
    ''' </summary>
    Private Shared m_fileName As String

    Private Shared m_xmlDoc As XmlDocument

    ''' <summary>
    ''' Falls back to a fixed default path when nothing was assigned. Setting a new name after
    ''' XmlDoc has loaded does not reload anything, because XmlDoc only loads while its cached field
    ''' is Nothing.
    ''' </summary>
    Public Shared Property FileName() As String
        Get
            If m_fileName Is Nothing Then
                m_fileName = "d:\controlInfo.xml"
            End If
            Return m_fileName
        End Get
        Set(ByVal Value As String)
            m_fileName = Value
        End Set
    End Property

    ''' <summary>
    ''' The first Get creates the file if it is missing, then loads it and caches it. Later gets
    ''' return the cached document, and changes stay in memory until GetInfo calls Save. The setter
    ''' replaces the cache outright.
    ''' </summary>
    Public Shared Property XmlDoc() As XmlDocument
        Get
            If m_xmlDoc Is Nothing Then
                If Not File.Exists(FileName) Then
                    ' CreateTime and UpdateTime both receive this same minute-precision stamp;
                    ' nothing here updates UpdateTime later.
                    Dim strDatetime As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm")
                    Dim writer As New XmlTextWriter(FileName, Nothing)
                    writer.Formatting = Formatting.Indented
                    writer.Indentation = 4
                    writer.WriteStartDocument()
                    writer.WriteStartElement(m_strRootPath.Replace("//", ""))
                    writer.WriteStartAttribute("CreateTime", Nothing)
                    writer.WriteString(strDatetime)
                    writer.WriteEndAttribute()
                    writer.WriteStartAttribute("UpdateTime", Nothing)
                    writer.WriteString(strDatetime)
                    writer.WriteEndAttribute()
                    writer.WriteEndElement()
                    writer.WriteEndDocument()
                    writer.Flush()
                    ' The writer is closed before Load on the next lines opens the same file
                    ' again.
                    writer.Close()
                End If
                m_xmlDoc = New XmlDocument()
                m_xmlDoc.Load(FileName)
            End If
            Return m_xmlDoc
        End Get
        Set(ByVal Value As XmlDocument)
            m_xmlDoc = Value
        End Set
    End Property

#Region "记录窗体文本"
    ''' <summary>
    ''' Inserts or updates nodes in a fixed order: the Assembly element, then the Form element, then
    ''' the controls, then the context menus. Each child is added only after its parent element
    ''' exists. Any exception ends the walk in the Catch below, and because Save is the last step
    ''' inside Try, nothing from that call is written to disk.
    ''' </summary>
    Public Shared Sub GetInfo(ByVal form As System.Windows.Forms.Form)
        Try
            '程序集命名体（不加后面版本号等信息）
            Dim strAssemblyName = Assembly.GetAssembly(form.GetType()).GetName().Name
            Dim xmlNode As XmlNode
            Dim formPath As String
            formPath = m_strRootPath & "//Assembly[@ID='" & strAssemblyName & "']"
            ' Makes sure an Assembly element for this assembly exists under the root before any
            ' Form lookup under it.
            If XmlDoc.SelectNodes(formPath).Count = 0 Then
                Dim ele As XmlNode
                Dim eleAttr As XmlAttribute
                ele = XmlDoc.CreateElement("Assembly")
                eleAttr = XmlDoc.CreateAttribute("ID")
                eleAttr.Value = strAssemblyName
                ele.Attributes.Append(eleAttr)
                XmlDoc.SelectSingleNode(m_strRootPath).AppendChild(ele)
            End If
            Dim formID As String
            '命名空间
            formID = "txt_" & strAssemblyName & "_" & form.GetType().FullName.Replace(".", "_") & "_" & form.Name
            Dim formText As String
            formText = form.Text
            Dim formTextX As String
            formTextX = ""
            Dim formWidth As String
            formWidth = "" & form.Width
            ' Uses a direct child step, so it only finds Form elements placed straight under this
            ' Assembly element, which is where this method puts them.
            xmlNode = XmlDoc.SelectSingleNode(formPath + "/Form[@ID='" & formID & "']")
            If xmlNode Is Nothing Then
                Dim formTemp As XmlNode
                Dim formidForTemp As XmlAttribute
                Dim formTextForTemp As XmlAttribute
                Dim formTextXForTemp As XmlAttribute
                Dim formWidthForTemp As XmlAttribute
                formTemp = XmlDoc.CreateElement("Form")

                formidForTemp = XmlDoc.CreateAttribute("ID")
                formidForTemp.Value = formID
                formTemp.Attributes.Append(formidForTemp)

                formTextForTemp = XmlDoc.CreateAttribute("TextZh")
                formTextForTemp.Value = formText
                formTemp.Attributes.Append(formTextForTemp)

                formTextXForTemp = XmlDoc.CreateAttribute("TextX")
                formTextXForTemp.Value = formTextX
                formTemp.Attributes.Append(formTextXForTemp)

                formWidthForTemp = XmlDoc.CreateAttribute("Width")
                formWidthForTemp.Value = formWidth
                formTemp.Attributes.Append(formWidthForTemp)

                XmlDoc.SelectSingleNode(formPath).AppendChild(formTemp)
            Else
                xmlNode.Attributes("TextZh").Value = formText
            End If

            ' From here on, formPath addresses the Form element. Every control and menu lookup
            ' below searches its descendants.
            formPath = formPath + "//Form[@ID='" + formID + "']"
            For Each ctlControl As Control In form.Controls
                Dim typeName As String = ctlControl.GetType().Name
                Dim typeBase As String = ctlControl.GetType().BaseType.Name

                ' Children of a TabControl, or of a control whose direct base type is UserControl,
                ' get an earlier pass here that builds the same IDs the recursive pass at the next
                ' call builds. Because this pass runs first, these children are appended directly
                ' under the Form element. The later pass then finds them through the descendant
                ' search in AddNode and only updates them.
                If typeName = "TabControl" OrElse typeBase = "UserControl" Then
                    For Each ctlMember As Control In ctlControl.Controls
                        GetControlInfo(ctlMember, formPath, formID & "_" & ctlControl.Name)
                    Next
                End If
                GetControlInfo(ctlControl, formPath, formID)
            Next
            ' 添加右键菜单信息
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static
            ' Get the properties containing ContextMenu values  
            Dim propArr As PropertyInfo() = form.GetType().GetProperties(flags)
            For Each prop As PropertyInfo In propArr
                If prop.PropertyType.Name = "ContextMenu" Then
                    ' Get the value  
                    Dim mnu As ContextMenu = Nothing
                    Try
                        mnu = DirectCast(prop.GetValue(form, Nothing), ContextMenu)
                    Catch
                    End Try

                    If Not mnu Is Nothing Then
                        For Each m As MenuItem In mnu.MenuItems
                            AddContextMenuItem(m, formPath, formID, form)
                        Next
                    End If

                End If
            Next
            ' ContextMenuStrip instances are found only through non-public instance fields, so a
            ' strip exposed only through a public field or a property is not recorded.
            Dim fields() As FieldInfo = form.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            For Each field As FieldInfo In fields
                If field.FieldType.Name = "ContextMenuStrip" Then
                    Dim strip As ContextMenuStrip = Nothing
                    Try
                        strip = DirectCast(field.GetValue(form), ContextMenuStrip)
                    Catch
                    End Try

                    If Not strip Is Nothing Then
                        ' OfType keeps only menu items, so separators and other strip item kinds
                        ' are skipped together with their sub-items.
                        For Each stripItem As ToolStripMenuItem In strip.Items.OfType(Of ToolStripMenuItem)()

                            AddContextToolStripMenuItem(stripItem, formPath, formID, form)
                        Next
                    End If

                End If
            Next
            ' Writes the whole cached document, which includes the nodes of every form recorded so
            ' far, not just this one.
            XmlDoc.Save(FileName)
        Catch ex As Exception
            ' The error is shown to the user and swallowed, so callers never see an exception from
            ' this method.
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' An item with empty Text is not recorded, but its sub-items are still visited. Every item,
    ''' however deeply nested, gets the form ID as its parent ID and is appended directly under the
    ''' Form element, so the menu hierarchy is flattened. The name segment comes from
    ''' frm.GetPropertyName.
    ''' </summary>
    Private Shared Sub AddContextMenuItem(ByVal menu As System.Windows.Forms.MenuItem, ByVal parentPath As String, ByVal parentID As String, ByVal frm As Form)
        If menu.Text <> "" Then
            Dim strID As String
            Dim strPath As String
            Dim txtZh As String
            Dim txtX As String
            Dim width As String
            Dim ctlType As String
            Dim ctlName As String
            Dim memo As String
            Dim name As String = frm.GetPropertyName(menu)
            strID = parentID & "_" & name
            strPath = parentPath & "//Control[@ID='" & strID & "']"
            txtZh = menu.Text
            txtX = ""
            width = ""
            ctlType = menu.GetType().FullName
            ctlName = name
            memo = "右键菜单"
            AddNode(parentPath, strPath, strID, txtZh, txtX, width, ctlType, ctlName, memo)
        End If
        For Each m As MenuItem In menu.MenuItems
            AddContextMenuItem(m, parentPath, parentID, frm)
        Next
    End Sub

    ''' <summary>
    ''' Works the same way as AddContextMenuItem, but takes the name segment from the item's own
    ''' Name property and only descends into ToolStripMenuItem entries of DropDownItems.
    ''' </summary>
    Private Shared Sub AddContextToolStripMenuItem(ByVal menu As System.Windows.Forms.ToolStripMenuItem, ByVal parentPath As String, ByVal parentID As String, ByVal frm As Form)
        If menu.Text <> "" Then
            Dim strID As String
            Dim strPath As String
            Dim txtZh As String
            Dim txtX As String
            Dim width As String
            Dim ctlType As String
            Dim ctlName As String
            Dim memo As String
            Dim name As String = menu.Name
            strID = parentID & "_" & name
            strPath = parentPath & "//Control[@ID='" & strID & "']"
            txtZh = menu.Text
            txtX = ""
            width = ""
            ctlType = menu.GetType().FullName
            ctlName = name
            memo = "右键菜单"
            AddNode(parentPath, strPath, strID, txtZh, txtX, width, ctlType, ctlName, memo)
        End If
        For Each m As System.Windows.Forms.ToolStripMenuItem In menu.DropDownItems.OfType(Of System.Windows.Forms.ToolStripMenuItem)()
            AddContextToolStripMenuItem(m, parentPath, parentID, frm)
        Next
    End Sub
    ''' <summary>
    ''' Records one control and, through recursion, its children. The skip checks compare the simple
    ''' type name exactly, so a subclass with a different name is recorded. A skipped control's
    ''' children are never visited.
    ''' </summary>
    Private Shared Sub GetControlInfo(ByVal ctlParent As Control, ByVal parentPath As String, ByVal parentID As String)
        If ctlParent Is Nothing Then
            Return
        End If
        Dim typeName As String
        typeName = ctlParent.GetType().Name
        If typeName = "TextBox" Then
            Return
        End If
        If typeName = "ComboBox" Then
            Return
        End If
        If typeName = "DateTimePicker" Then
            Return
        End If
        If typeName = "MdiClient" Then
            Return
        End If
        If typeName = "NumericUpDown" Then
            Return
        End If
        Dim strID As String
        Dim strPath As String
        Dim txtZh As String
        Dim txtX As String
        Dim width As String
        Dim ctlType As String
        Dim ctlName As String
        Dim memo As String

        ' IDs chain through the nesting. A child "btnOk" of panel "pnl" on a form with ID F gets
        ' "F_pnl_btnOk", and its XPath searches below the panel's element.
        strID = parentID & "_" & ctlParent.Name
        strPath = parentPath & "//Control[@ID='" & strID & "']"
        txtZh = ctlParent.Text
        txtX = ""
        width = "" & ctlParent.Width
        ctlType = ctlParent.GetType().FullName
        ctlName = ctlParent.Name
        memo = ""
        ' A ToolBar is not recorded itself. Each button gets its own node keyed by its index, so
        ' the third button of "tb" becomes "F_tb_2". Reordering buttons therefore changes which
        ' recorded text a button maps to. The button tooltip is stored as TipZh with an empty
        ' TipX.
        If typeName = "ToolBar" Then
            Dim toolbar As ToolBar = DirectCast(ctlParent, ToolBar)
            Dim btnCount As Integer = toolbar.Buttons.Count
            Dim strToolTipZh As String
            Dim strToolTipX As String

            For i As Integer = 0 To btnCount - 1
                Dim btn As ToolBarButton = toolbar.Buttons(i)

                strID = parentID & "_" & ctlParent.Name & "_" & i
                strPath = parentPath & "//Control[@ID='" & strID & "']"
                txtZh = btn.Text
                txtX = ""
                width = ""
                ctlType = "System.Windows.Forms.ToolBarButton"
                ctlName = "" & i
                strToolTipZh = btn.ToolTipText
                strToolTipX = ""
                memo = ""
                AddNode(parentPath, strPath, strID, txtZh, txtX, width, ctlType, ctlName, memo, strToolTipZh, strToolTipX)
            Next
            Return
        End If
        ' The match is by the type name MyC1FlexGrid, and the control is handled as a C1FlexGrid.
        ' One node is written per column, keyed by the column Name, holding the Caption as text
        ' and the column index as Name. The grid itself and its child controls are not recorded.
        If typeName = "MyC1FlexGrid" Then
            Dim tagGrid As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(ctlParent, C1.Win.C1FlexGrid.C1FlexGrid)
            Dim colsCount As Integer = tagGrid.Cols.Count
            Dim toolTipZh As String
            Dim toolTipX As String
            For i As Integer = 0 To colsCount - 1
                strID = parentID & "_" & ctlParent.Name & "_" & tagGrid.Cols(i).Name
                strPath = parentPath & "//Control[@ID='" & strID & "']"
                txtZh = tagGrid.Cols(i).Caption
                txtX = ""
                width = ""
                ctlType = tagGrid.Cols(i).GetType().FullName
                ctlName = "" & i
                toolTipZh = ""
                toolTipX = ""
                memo = ""
                AddNode(parentPath, strPath, strID, txtZh, txtX, width, ctlType, ctlName, memo, toolTipZh, toolTipX)
            Next
            Return
        End If
        ' The ordinary case. The control's node is added first, so it can serve as parentPath when
        ' its own children recurse with its path and ID.
        AddNode(parentPath, strPath, strID, txtZh, txtX, width, ctlType, ctlName, memo)
        For Each ctlTemp As Control In ctlParent.Controls
            GetControlInfo(ctlTemp, strPath, strID)
        Next

    End Sub

    ''' <summary>
    ''' Inserts or updates one Control element. newPath searches all descendants of the Form
    ''' element, so an existing node is found even if it sits under a different parent. A new
    ''' element gets ID, TextZh, TextX, Width, Type, Name and Memo, plus TipZh and TipX when tooltip
    ''' arguments are given. An existing element only has TextZh, Width and, when tooltips are
    ''' given, TipZh refreshed. A call without extra arguments passes an empty ParamArray, which the
    ''' Length checks rely on.
    ''' </summary>
    Private Shared Sub AddNode(ByVal parentPath As String, ByVal newPath As String, ByVal id As String, _
   ByVal txtZh As String, ByVal txtX As String, ByVal width As String, ByVal ctlType As String, _
   ByVal ctlName As String, ByVal strMemo As String, ByVal ParamArray toolTipText() As String)
        Dim xmlNode As XmlNode
        xmlNode = XmlDoc.SelectSingleNode(newPath)
        If xmlNode Is Nothing Then
            Dim ele As XmlNode
            Dim eleID As XmlAttribute
            Dim eleTxtZh As XmlAttribute
            Dim eleTxtX As XmlAttribute
            Dim eleWidth As XmlAttribute
            Dim eleCtlType As XmlAttribute
            Dim eleCtlName As XmlAttribute
            Dim eleMemo As XmlAttribute
            Dim elebtnTip As XmlAttribute
            Dim btnTipX As XmlAttribute

            ele = XmlDoc.CreateElement("Control")
            eleID = XmlDoc.CreateAttribute("ID")
            eleID.Value = id
            ele.Attributes.Append(eleID)


            eleTxtZh = XmlDoc.CreateAttribute("TextZh")
            eleTxtZh.Value = txtZh
            ele.Attributes.Append(eleTxtZh)

            eleTxtX = XmlDoc.CreateAttribute("TextX")
            eleTxtX.Value = txtX
            ele.Attributes.Append(eleTxtX)

            eleWidth = XmlDoc.CreateAttribute("Width")
            eleWidth.Value = width
            ele.Attributes.Append(eleWidth)

            eleCtlType = XmlDoc.CreateAttribute("Type")
            eleCtlType.Value = ctlType
            ele.Attributes.Append(eleCtlType)

            eleCtlName = XmlDoc.CreateAttribute("Name")
            eleCtlName.Value = ctlName
            ele.Attributes.Append(eleCtlName)

            eleMemo = XmlDoc.CreateAttribute("Memo")
            eleMemo.Value = strMemo
            ele.Attributes.Append(eleMemo)
            If toolTipText IsNot Nothing AndAlso toolTipText.Length > 0 Then
                elebtnTip = XmlDoc.CreateAttribute("TipZh")
                elebtnTip.Value = toolTipText(0)
                ele.Attributes.Append(elebtnTip)

                btnTipX = XmlDoc.CreateAttribute("TipX")
                btnTipX.Value = toolTipText(1)
                ele.Attributes.Append(btnTipX)
            End If
            ' parentPath must already select an element. The callers guarantee this by adding each
            ' parent before recursing into its children.
            XmlDoc.SelectSingleNode(parentPath).AppendChild(ele)
        Else
            xmlNode.Attributes("TextZh").Value = txtZh
            xmlNode.Attributes("Width").Value = width
            If toolTipText IsNot Nothing AndAlso toolTipText.Length > 0 Then
                xmlNode.Attributes("TipZh").Value = toolTipText(0)
            End If
        End If
    End Sub
#End Region

#Region "设置窗体文本"
    ''' <summary>
    ''' Reads no XML. For each ID it calls Program.GetMessage with the ID and "ZhiBan", and applies
    ''' the result only when it is neither empty nor "Not Found". The ID rules mirror GetInfo. Only
    ''' controls and menus present on the form at call time are affected. Errors end the walk and
    ''' are shown in a message box.
    ''' </summary>
    Public Shared Sub SetInfo(ByVal form As Form)
        Try
            '程序集命名体（不加后面版本号等信息）
            Dim strAssemblyName = Assembly.GetAssembly(form.GetType()).GetName().Name
            Dim formID As String
            '命名空间
            formID = "txt_" & strAssemblyName & "_" & form.GetType().FullName.Replace(".", "_") & "_" & form.Name
            Dim strFormText As String
            strFormText = ""
            ' If the lookup for the form title fails, the title is left unchanged.
            Try
                strFormText = Program.GetMessage(formID, "ZhiBan")
            Catch
            End Try
            If strFormText <> "" And strFormText <> "Not Found" Then
                form.Text = strFormText
            End If
            For Each ctlControl As Control In form.Controls
                Dim typeName As String = ctlControl.GetType().Name
                Dim typeBase As String = ctlControl.GetType().BaseType.Name
                ' The same early pass as in GetInfo. The children receive the same IDs they were
                ' recorded under, and their text is looked up again by the recursive pass that
                ' follows.
                If typeName = "TabControl" OrElse typeBase = "UserControl" Then
                    For Each ctlMember As Control In ctlControl.Controls
                        SetControlInfo(ctlMember, formID & "_" & ctlControl.Name)
                    Next
                End If
                SetControlInfo(ctlControl, formID)
            Next
            ' 添加右键菜单信息
            Dim flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static
            ' Get the properties containing ContextMenu values  
            Dim propArr As PropertyInfo() = form.GetType().GetProperties(flags)
            For Each prop As PropertyInfo In propArr
                If prop.PropertyType.Name = "ContextMenu" Then
                    ' Get the value  
                    Dim mnu As ContextMenu = Nothing
                    Try
                        mnu = DirectCast(prop.GetValue(form, Nothing), ContextMenu)
                    Catch
                    End Try

                    If Not mnu Is Nothing Then
                        For Each m As MenuItem In mnu.MenuItems
                            SetContextMenuItem(m, formID, form)
                        Next
                    End If

                End If
            Next
            Dim fields() As FieldInfo = form.GetType().GetFields(BindingFlags.Instance Or BindingFlags.NonPublic)
            For Each field As FieldInfo In fields
                If field.FieldType.Name = "ContextMenuStrip" Then
                    Dim strip As ContextMenuStrip = Nothing
                    Try
                        strip = DirectCast(field.GetValue(form), ContextMenuStrip)
                    Catch
                    End Try

                    If Not strip Is Nothing Then
                        For Each stripItem As ToolStripMenuItem In strip.Items.OfType(Of ToolStripMenuItem)()
                            SetContextToolStripMenuItem(stripItem, formID, form)
                        Next
                    End If

                End If
            Next
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Applies looked-up text to one control and its children. It skips the same types as
    ''' GetControlInfo, and also any type named exactly C1FlexGrid.
    ''' </summary>
    Private Shared Sub SetControlInfo(ByVal ctlParent As Control, ByVal parentID As String)
        If ctlParent Is Nothing Then
            Return
        End If
        Dim typeName As String
        typeName = ctlParent.GetType().Name
        If typeName = "TextBox" Then
            Return
        End If
        If typeName = "ComboBox" Then
            Return
        End If
        If typeName = "DateTimePicker" Then
            Return
        End If
        If typeName = "C1FlexGrid" Then
            Return
        End If
        If typeName = "MdiClient" Then
            Return
        End If
        If typeName = "NumericUpDown" Then
            Return
        End If

        Dim strID As String
        Dim strText As String

        strID = parentID & "_" & ctlParent.Name
        strText = ""
        If typeName = "ToolBar" Then
            Dim toolbar As ToolBar = DirectCast(ctlParent, ToolBar)
            Dim btnCount As Integer = toolbar.Buttons.Count
            For i As Integer = 0 To btnCount - 1
                Dim btn As ToolBarButton = toolbar.Buttons(i)
                ' The button index gives the same ID that GetControlInfo recorded. A failed lookup
                ' is swallowed here.
                strID = parentID & "_" & ctlParent.Name & "_" & i
                Try
                    strText = Program.GetMessage(strID, "ZhiBan")
                Catch
                End Try
                If strText <> "" And strText <> "Not Found" Then
                    btn.Text = strText
                End If
            Next
            Return
        End If
        If typeName = "MyC1FlexGrid" Then
            Dim tagGrid As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(ctlParent, C1.Win.C1FlexGrid.C1FlexGrid)
            Dim dt As DataTable = TryCast(tagGrid.DataSource, DataTable)


            ' Column captions are applied only when the grid's data source is a DataTable. With no
            ' data source, or another kind of source, the grid is left alone.
            If dt Is Nothing Then
                Return
            End If
            ' Column IDs use the column Name as in GetControlInfo. These lookups are not wrapped,
            ' so an exception reaches the Catch in SetInfo and stops the walk for the remaining
            ' controls.
            Dim colsCount As Integer = tagGrid.Cols.Count
            For i As Integer = 0 To colsCount - 1

                strID = parentID & "_" & ctlParent.Name & "_" & tagGrid.Cols(i).Name
                strText = Program.GetMessage(strID, "ZhiBan")
                If strText <> "" And strText <> "Not Found" Then
                    tagGrid.Cols(i).Caption = strText
                End If
            Next
            Return
        End If
        ' When the culture name is "ru-RU", a TreeView gets a fixed 9-point font even if no text
        ' is found for it. Other controls get that font only when translated text is applied
        ' below.
        If typeName = "TreeView" And Program.GetCultureName() = "ru-RU" Then
            Dim tv As TreeView = DirectCast(ctlParent, TreeView)
            tv.Font = New Font("Microsoft NeoGothic", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        End If
        ' Not wrapped in Try, so an exception here also reaches the Catch in SetInfo.
        strText = Program.GetMessage(strID, "ZhiBan")
        If strText <> "" And strText <> "Not Found" Then
            ctlParent.Text = strText
            If Program.GetCultureName() = "ru-RU" Then
                ctlParent.Font = New Font("Microsoft NeoGothic", 9.0!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            End If
        End If
        ' Children are visited whether or not this control's text was found, using this control's
        ' ID as their parent ID.
        For Each ctlTemp As Control In ctlParent.Controls
            SetControlInfo(ctlTemp, strID)
        Next
    End Sub

    ''' <summary>
    ''' Builds the same flat ID as AddContextMenuItem, the form ID plus the GetPropertyName result,
    ''' then reuses sID to hold the looked-up text. Items with empty Text are not looked up, but
    ''' their sub-items are still visited.
    ''' </summary>
    Private Shared Sub SetContextMenuItem(ByVal menu As System.Windows.Forms.MenuItem, ByVal parentID As String, ByVal frm As Form)
        If menu.Text <> "" Then
            Dim sID As String
            Dim name As String = frm.GetPropertyName(menu)
            sID = parentID & "_" & name
            sID = Program.GetMessage(sID, "ZhiBan")
            If sID <> "" And sID <> "Not Found" Then
                menu.Text = sID
            End If
        End If
        For Each m As MenuItem In menu.MenuItems
            SetContextMenuItem(m, parentID, frm)
        Next
    End Sub

    ''' <summary>
    ''' Uses the same ID rule as AddContextToolStripMenuItem, based on the item Name. Only
    ''' ToolStripMenuItem entries of DropDownItems are visited.
    ''' </summary>
    Private Shared Sub SetContextToolStripMenuItem(ByVal menu As System.Windows.Forms.ToolStripMenuItem, ByVal parentID As String, ByVal frm As Form)
        If menu.Text <> "" Then
            Dim sID As String
            Dim name As String = menu.Name
            sID = parentID & "_" & name
            sID = Program.GetMessage(sID, "ZhiBan")
            If sID <> "" And sID <> "Not Found" Then
                menu.Text = sID
            End If
        End If
        For Each m As System.Windows.Forms.ToolStripMenuItem In menu.DropDownItems.OfType(Of System.Windows.Forms.ToolStripMenuItem)()
            SetContextToolStripMenuItem(m, parentID, frm)
        Next
    End Sub
#End Region


End Class
