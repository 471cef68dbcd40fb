Partial Class FrmExample
    Inherits ZhiBanCommon.Form

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents ToolBar1 As ToolBar
    Friend WithEvents ToolBarButton1 As ToolBarButton
    Friend WithEvents ToolBarButton2 As ToolBarButton
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents grdDepartment As MyC1FlexGrid
    Friend WithEvents cmbDepartment As ComboBox
    Friend WithEvents ContextMenu1 As ContextMenu
    Friend WithEvents mnuRefresh As MenuItem
    Friend WithEvents MainMenu1 As MainMenu
    Friend WithEvents mnuLanguage As MenuItem
    Friend WithEvents mnuChinese As MenuItem
    Friend WithEvents mnuEnglish As MenuItem
    Friend WithEvents mnuRussian As MenuItem
    Friend WithEvents mnuDefault As MenuItem
    Friend WithEvents mnuExport As MenuItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New Label()
        Me.Button1 = New Button()
        Me.ToolBar1 = New ToolBar()
        Me.ToolBarButton1 = New ToolBarButton()
        Me.ToolBarButton2 = New ToolBarButton()
        Me.TabControl1 = New TabControl()
        Me.TabPage1 = New TabPage()
        Me.grdDepartment = New MyC1FlexGrid()
        Me.cmbDepartment = New ComboBox()
        Me.ContextMenu1 = New ContextMenu()
        Me.mnuRefresh = New MenuItem()
        Me.MainMenu1 = New MainMenu(Me.components)
        Me.mnuLanguage = New MenuItem()
        Me.mnuChinese = New MenuItem()
        Me.mnuEnglish = New MenuItem()
        Me.mnuRussian = New MenuItem()
        Me.mnuDefault = New MenuItem()
        Me.mnuExport = New MenuItem()
        '
        'ToolBar1
        '
        Me.ToolBarButton1.Text = "保存"
        Me.ToolBarButton1.ToolTipText = "保存数据"
        Me.ToolBarButton2.Text = "关闭"
        Me.ToolBarButton2.ToolTipText = "关闭窗口"
        Me.ToolBar1.Buttons.AddRange(New ToolBarButton() {Me.ToolBarButton1, Me.ToolBarButton2})
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.TextAlign = ToolBarTextAlign.Right
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 20)
        Me.Label1.Text = "值班部门"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(220, 36)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 26)
        Me.Button1.Text = "问候"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(12, 70)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Size = New System.Drawing.Size(400, 200)
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.grdDepartment)
        Me.TabPage1.Controls.Add(Me.cmbDepartment)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "部门"
        '
        'grdDepartment
        '
        Me.grdDepartment.Location = New System.Drawing.Point(6, 36)
        Me.grdDepartment.Name = "grdDepartment"
        Me.grdDepartment.Size = New System.Drawing.Size(300, 100)
        '
        'cmbDepartment
        '
        Me.cmbDepartment.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cmbDepartment.Location = New System.Drawing.Point(6, 6)
        Me.cmbDepartment.Name = "cmbDepartment"
        Me.cmbDepartment.Size = New System.Drawing.Size(200, 24)
        '
        'ContextMenu1
        '
        Me.mnuRefresh.Text = "刷新"
        Me.ContextMenu1.MenuItems.AddRange(New MenuItem() {Me.mnuRefresh})
        '
        'MainMenu1
        '
        Me.mnuLanguage.Text = "语言"
        Me.mnuChinese.Text = "中文"
        Me.mnuEnglish.Text = "English"
        Me.mnuRussian.Text = "Русский"
        Me.mnuDefault.Text = "设为启动语言"
        Me.mnuLanguage.MenuItems.AddRange(New MenuItem() {Me.mnuChinese, Me.mnuEnglish, Me.mnuRussian, Me.mnuDefault})
        Me.mnuExport.Text = "导出文本"
        Me.MainMenu1.MenuItems.AddRange(New MenuItem() {Me.mnuLanguage, Me.mnuExport})
        '
        'FrmExample
        '
        Me.ClientSize = New System.Drawing.Size(424, 282)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolBar1)
        Me.ContextMenu = Me.ContextMenu1
        Me.Menu = Me.MainMenu1
        Me.Name = "FrmExample"
        Me.Text = "值班示例"
    End Sub

End Class
