Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Comical.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property film32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("film32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property film() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("film"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property film_new() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("film_new"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property heart_add() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("heart_add"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property heart_delete() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("heart_delete"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
