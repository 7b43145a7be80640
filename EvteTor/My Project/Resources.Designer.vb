'------------------------------------------------------------------------------
' The strongly typed resources of Resources.resx, in the form that the resource designer writes.
'------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Namespace My.Resources
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager
        Private resourceCulture As Global.System.Globalization.CultureInfo

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("EvteTor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AddIcon24x24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AddIcon24x24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DelIcon24x24() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DelIcon24x24", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>T-SQL: creates SP_UpdateConfigVistas, which replaces the rows of GConfigVistas with those of its table parameter.</summary>
        Friend ReadOnly Property SP_UpdateConfigVistas() As String
            Get
                Return ResourceManager.GetString("SP_UpdateConfigVistas", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Symbol_Check() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Symbol_Check", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Symbol_Delete_12x12() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Symbol_Delete_12x12", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SystemName() As String
            Get
                Return ResourceManager.GetString("SystemName", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
