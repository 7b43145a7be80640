' Stand-in for the host program's ribbon form (not available here): a plain form with a ribbon at the
' top, a client panel filling the rest and a status strip at the bottom (form name and program message).
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository

Namespace LORVAVEX.MINETRA.WinForms
Public Class eBookGeneralRibbonForm
	Inherits System.Windows.Forms.Form

	Protected Friend WithEvents RibbonControl As RibbonControl
	Protected Friend WithEvents ClientPanel As PanelControl
	Protected Friend WithEvents GeneralSmallImageCollection As ImageCollection
	Protected Friend WithEvents RepositoryItemProgressBar1 As RepositoryItemProgressBar
	Protected Friend WithEvents FormNameBarStaticItem As BarStaticItem
	Private ReadOnly m_Status As New StatusStrip
	Private ReadOnly m_Message As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
	Protected bStart As Boolean = True
	Protected bEnableEvents As Boolean

	Public Property DescripcionFormulario As String
	Public Property FechaCreacionFormulario As Date
	Public Property FechaModificacionFormulario As Date
	Public Property ProgramadorAutor As String
	Public Property ProgramadorUltimaModificación As String
	Public ReadOnly Property IconOptions As FormIconOptions

	Public Sub New()
		IconOptions = New FormIconOptions(Me)
		RibbonControl = New RibbonControl With {.Dock = DockStyle.Top}
		ClientPanel = New PanelControl With {.Dock = DockStyle.Fill}
		GeneralSmallImageCollection = New ImageCollection()
		RepositoryItemProgressBar1 = New RepositoryItemProgressBar()
		FormNameBarStaticItem = New BarStaticItem()
		m_Status.Items.Add(FormNameBarStaticItem.CreateLink())
		m_Status.Items.Add(m_Message)
		Controls.Add(ClientPanel)
		Controls.Add(RibbonControl)
		Controls.Add(m_Status)
	End Sub

	''' <summary>Shows a message in the status strip.</summary>
	Public Sub SetProgramMessage(Message As String)
		m_Message.Text = Message
	End Sub

	Public Class FormIconOptions
		Private ReadOnly m_Form As Form

		Friend Sub New(form As Form)
			m_Form = form
		End Sub

		''' <summary>Sets the form's icon (Nothing is ignored).</summary>
		Public Property Icon As Icon
			Get
				Return m_Form.Icon
			End Get
			Set(value As Icon)
				If value IsNot Nothing Then m_Form.Icon = value
			End Set
		End Property
	End Class
End Class
End Namespace
