Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private ReadOnly resourceMan As New Global.System.Resources.ResourceManager("ASCOM.BravaRo.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property ASCOM() As Global.System.Drawing.Bitmap
            Get
                Return CType(resourceMan.GetObject("ASCOM"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
