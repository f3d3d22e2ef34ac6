Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to the images in Resources.resx.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("MailManager.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property StopHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StopHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WarningHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("WarningHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FillDownHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FillDownHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BarCodeHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BarCodeHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteHS_Red() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteHS_Red"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property AddTableHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AddTableHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EditCodeHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EditCodeHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CopyHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CopyHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property RefreshDocViewHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("RefreshDocViewHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Edit_UndoHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Edit_UndoHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CheckBoxHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CheckBoxHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
