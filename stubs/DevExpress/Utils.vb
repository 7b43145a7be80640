' Stand-in for DevExpress (not available here): the shared helper types of DevExpress.Utils
' (tool tips, image collections, appearance and format settings, common enums).
Imports System.ComponentModel

Namespace DevExpress.Utils
Public Enum DefaultBoolean
	[True]
	[False]
	[Default]
End Enum

Public Enum HorzAlignment
	[Default]
	Near
	Center
	Far
End Enum

Public Enum FormatType
	None
	Numeric
	DateTime
	Custom
End Enum

''' <summary>Format of a value: a composite string such as "{0:c2}" or a plain one such as "n2".</summary>
Public Class FormatInfo
	Public Property FormatString As String = ""
	Public Property FormatType As FormatType = FormatType.None

	Friend Function FormatValue(value As Object) As String
		If value Is Nothing OrElse IsDBNull(value) Then Return ""
		If FormatType <> FormatType.None AndAlso Not String.IsNullOrEmpty(FormatString) Then
			If FormatString.Contains("{") Then Return String.Format(FormatString, value)
			If TypeOf value Is IFormattable Then Return DirectCast(value, IFormattable).ToString(FormatString, Nothing)
		End If
		Return value.ToString()
	End Function
End Class

Public Class AppearanceOptions
	Public Property UseFont As Boolean
	Public Property UseForeColor As Boolean
End Class

''' <summary>Font and colour of a part of a control; the owner applies them when they change.</summary>
Public Class AppearanceObject
	Friend Changed As Action
	Private m_ForeColor As Color
	Private m_Font As Font
	Public ReadOnly Property Options As New AppearanceOptions

	Public Property ForeColor As Color
		Get
			Return m_ForeColor
		End Get
		Set(value As Color)
			m_ForeColor = value
			Changed?.Invoke()
		End Set
	End Property

	Public Property Font As Font
		Get
			Return m_Font
		End Get
		Set(value As Font)
			m_Font = value
			Changed?.Invoke()
		End Set
	End Property
End Class

''' <summary>Image settings of a button, bar item or layout item.</summary>
Public Class ImageOptions
	Friend Changed As Action
	Private m_Image As Image
	Private m_Align As DevExpress.XtraEditors.ImageAlignToText
	Public Property LargeImageIndex As Integer = -1
	Public Property AllowGlyphSkinning As DefaultBoolean = DefaultBoolean.Default

	Public Property Image As Image
		Get
			Return m_Image
		End Get
		Set(value As Image)
			m_Image = value
			Changed?.Invoke()
		End Set
	End Property

	Public Property ImageToTextAlignment As DevExpress.XtraEditors.ImageAlignToText
		Get
			Return m_Align
		End Get
		Set(value As DevExpress.XtraEditors.ImageAlignToText)
			m_Align = value
			Changed?.Invoke()
		End Set
	End Property
End Class

Public Class BaseToolTipItem
	Public Property Text As String = ""
	Public Property LeftIndent As Integer
End Class

Public Class ToolTipItem
	Inherits BaseToolTipItem
End Class

Public Class ToolTipTitleItem
	Inherits BaseToolTipItem
End Class

Public Class ToolTipSeparatorItem
	Inherits BaseToolTipItem
End Class

Public Class SuperToolTip
	Public ReadOnly Property Items As New List(Of BaseToolTipItem)
End Class

Public Class ImageCollectionStreamer
End Class

''' <summary>The images of a collection and their key names (names are kept even without images).</summary>
Public Class ImageCollectionImages
	Inherits List(Of Image)
	Public ReadOnly Property Keys As New List(Of String)

	Public Sub SetKeyName(index As Integer, name As String)
		While Keys.Count <= index
			Keys.Add("")
		End While
		Keys(index) = name
	End Sub
End Class

Public Class ImageCollection
	Inherits Component
	Implements ISupportInitialize

	Public Sub New() : End Sub

	Public Sub New(container As IContainer)
		If container IsNot Nothing Then container.Add(Me)
	End Sub

	Public Property ImageSize As Size = New Size(16, 16)
	Public Property ImageStream As ImageCollectionStreamer
	Public ReadOnly Property Images As New ImageCollectionImages

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
End Class
End Namespace
