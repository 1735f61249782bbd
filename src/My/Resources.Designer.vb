Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("HAT500.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property DocumentHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DocumentHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property openfolderHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("openfolderHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property saveHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("saveHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SaveAllHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SaveAllHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PrintHS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PrintHS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 通讯正常() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("通讯正常"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 通讯连接() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("通讯连接"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 通讯故障() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("通讯故障"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property LED亮() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("LED亮"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Green_Ulight() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Green_Ulight"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 开关_合() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("开关_合"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 开关_断() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("开关_断"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
