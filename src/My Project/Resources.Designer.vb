Option Strict On
Option Explicit On

Namespace My.Resources

    'The plug-in's images (My.Resources), in the shape that the resource designer generates. The art
    'is not part of the project: each image in Resources.resx is a blank placeholder.
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("aitextraspi_reuse.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property favourite() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("favourite", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property object_folder_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("object_folder_16x16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StepBackArrow_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StepBackArrow_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property StepOverArrow_16x() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("StepOverArrow_16x", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tip_image() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tip_image", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
