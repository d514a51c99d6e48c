Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>A strongly-typed resource class for looking up the images of Resources.resx.</summary>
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
                    resourceMan = New Global.System.Resources.ResourceManager("velvatix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property boxdownload32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("boxdownload32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property boxupload32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("boxupload32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property Content() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Content", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property CopyLarge() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CopyLarge", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property CopyToLarge() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CopyToLarge", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property DeleteLarge() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteLarge", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property EditSmall() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("EditSmall", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property exporttodoc_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("exporttodoc_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property exporttortf_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("exporttortf_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property exporttoxls_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("exporttoxls_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property exporttoxps_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("exporttoxps_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property ExtraLarge() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ExtraLarge", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property feeds_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("feeds_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property HideSelectedItemsLarge() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HideSelectedItemsLarge", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property Large() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Large", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property List() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("List", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property loadfrom_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("loadfrom_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property Medium() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Medium", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property MoveToLarge() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("MoveToLarge", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property NavigationPaneLarge() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NavigationPaneLarge", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property NewFolderSmall() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NewFolderSmall", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property number_1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("number_1", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property number_2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("number_2", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property number_3() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("number_3", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property open_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("open_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property OpenSmall() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OpenSmall", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property OptionsLarge() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OptionsLarge", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property paste_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("paste_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property PasteLarge() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PasteLarge", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property pictureshapeoutlinecolor_16x16() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pictureshapeoutlinecolor_16x16", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property pictureshapeoutlinecolor_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pictureshapeoutlinecolor_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property PropertiesLarge() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PropertiesLarge", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property send_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("send_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property Small() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Small", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property Tiles() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Tiles", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        ''' <summary>Looks up a localized resource of type System.Drawing.Bitmap.</summary>
        Friend ReadOnly Property video_32x32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("video_32x32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
