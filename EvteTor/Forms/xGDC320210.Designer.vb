Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class xGDC320210
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.SaveBarButtonItem = New DevExpress.XtraBars.BarButtonItem()
        Me.ConfigGridControl = New DevExpress.XtraGrid.GridControl()
        Me.ConfigGridView = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.RFCLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.RFCTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ProjectLabelControl = New DevExpress.XtraEditors.LabelControl()
        Me.ProjectIdTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.AddSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.RemoveSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.SaveBarButtonItem})
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.ConfigGridControl)
        Me.ClientPanel.Controls.Add(Me.RFCLabelControl)
        Me.ClientPanel.Controls.Add(Me.RFCTextEdit)
        Me.ClientPanel.Controls.Add(Me.ProjectLabelControl)
        Me.ClientPanel.Controls.Add(Me.ProjectIdTextEdit)
        Me.ClientPanel.Controls.Add(Me.AddSimpleButton)
        Me.ClientPanel.Controls.Add(Me.RemoveSimpleButton)
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Configuración Multiempresa"
        '
        'RibbonPageGroup1
        '
        Me.RibbonPageGroup1.ItemLinks.Add(Me.SaveBarButtonItem)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "General"
        '
        'SaveBarButtonItem
        '
        Me.SaveBarButtonItem.Caption = "Guardar"
        Me.SaveBarButtonItem.Id = 1
        Me.SaveBarButtonItem.Name = "SaveBarButtonItem"
        '
        'ConfigGridControl
        '
        Me.ConfigGridControl.Location = New System.Drawing.Point(12, 12)
        Me.ConfigGridControl.MainView = Me.ConfigGridView
        Me.ConfigGridControl.Name = "ConfigGridControl"
        Me.ConfigGridControl.Size = New System.Drawing.Size(360, 200)
        Me.ConfigGridControl.TabIndex = 0
        '
        'ConfigGridView
        '
        Me.ConfigGridView.GridControl = Me.ConfigGridControl
        Me.ConfigGridView.Name = "ConfigGridView"
        Me.ConfigGridView.OptionsSelection.MultiSelect = True
        Me.ConfigGridView.OptionsView.ShowViewCaption = True
        Me.ConfigGridView.ViewCaption = "Empresas y proyectos"
        '
        'RFCLabelControl
        '
        Me.RFCLabelControl.Location = New System.Drawing.Point(12, 227)
        Me.RFCLabelControl.Name = "RFCLabelControl"
        Me.RFCLabelControl.Text = "RFC:"
        '
        'RFCTextEdit
        '
        Me.RFCTextEdit.Location = New System.Drawing.Point(80, 224)
        Me.RFCTextEdit.Name = "RFCTextEdit"
        Me.RFCTextEdit.Size = New System.Drawing.Size(150, 20)
        Me.RFCTextEdit.TabIndex = 1
        '
        'ProjectLabelControl
        '
        Me.ProjectLabelControl.Location = New System.Drawing.Point(12, 255)
        Me.ProjectLabelControl.Name = "ProjectLabelControl"
        Me.ProjectLabelControl.Text = "Proyecto:"
        '
        'ProjectIdTextEdit
        '
        Me.ProjectIdTextEdit.Location = New System.Drawing.Point(80, 252)
        Me.ProjectIdTextEdit.Name = "ProjectIdTextEdit"
        Me.ProjectIdTextEdit.Size = New System.Drawing.Size(150, 20)
        Me.ProjectIdTextEdit.TabIndex = 2
        '
        'AddSimpleButton
        '
        Me.AddSimpleButton.Location = New System.Drawing.Point(380, 12)
        Me.AddSimpleButton.Name = "AddSimpleButton"
        Me.AddSimpleButton.Size = New System.Drawing.Size(80, 24)
        Me.AddSimpleButton.TabIndex = 3
        Me.AddSimpleButton.Text = "Agregar"
        '
        'RemoveSimpleButton
        '
        Me.RemoveSimpleButton.Location = New System.Drawing.Point(380, 42)
        Me.RemoveSimpleButton.Name = "RemoveSimpleButton"
        Me.RemoveSimpleButton.Size = New System.Drawing.Size(80, 24)
        Me.RemoveSimpleButton.TabIndex = 4
        Me.RemoveSimpleButton.Text = "Quitar"
        '
        'xGDC320210
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(480, 420)
        Me.DescripcionFormulario = "Este formulario permite configurar las empresas (RFC) y el proyecto de cada una que recorre la importación multiempresa del formulario xGDC450010."
        Me.Name = "xGDC320210"
        Me.Text = "Configuración Multiempresa"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents SaveBarButtonItem As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents ConfigGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents ConfigGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents RFCLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents RFCTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ProjectLabelControl As DevExpress.XtraEditors.LabelControl
    Friend WithEvents ProjectIdTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents AddSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents RemoveSimpleButton As DevExpress.XtraEditors.SimpleButton
End Class
End Namespace
