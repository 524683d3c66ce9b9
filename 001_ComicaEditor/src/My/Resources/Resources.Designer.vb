Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  The images of Resources\Resources.resx, looked up by name.
    '''</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Comica.Editor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property bookmark_blue_add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bookmark_blue_add"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property bookmark_blue_delete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bookmark_blue_delete"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property bookmarks_preferences() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("bookmarks_preferences"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property floppy_disk_yellow() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("floppy_disk_yellow"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
