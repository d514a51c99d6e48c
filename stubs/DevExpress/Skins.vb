' Stand-in for DevExpress.Skins and DevExpress.LookAndFeel: one plain skin whose named colours are system colours.
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevExpress.LookAndFeel
    Public Enum LookAndFeelStyle
        UltraFlat = 1
        Skin = 5
    End Enum

    ''' <summary>The skin settings of a control (or the application's default); kept as values.</summary>
    Partial Public Class UserLookAndFeel
        Private Shared _default As UserLookAndFeel
        Public Sub New(owner As Object)
            Me.Owner = owner
        End Sub
        Public Shared ReadOnly Property [Default] As UserLookAndFeel
            Get
                If _default Is Nothing Then _default = New UserLookAndFeel(Nothing) With {.SkinName = "Metropolis"}
                Return _default
            End Get
        End Property
        Public ReadOnly Property Owner As Object
        ''' <summary>
        ''' Setting SkinName, Style or UseDefaultLookAndFeel here only stores the value; nothing is
        ''' raised or repainted, whereas in DevExpress a change raises StyleChanged and restyles the
        ''' controls that use this look and feel.
        ''' </summary>
        Public Property SkinName As String = String.Empty
        Public Property Style As LookAndFeelStyle = LookAndFeelStyle.Skin
        Public Property UseDefaultLookAndFeel As Boolean = True
        Public Sub SetSkinStyle(skinName As String)
            Me.SkinName = skinName
            Style = LookAndFeelStyle.Skin
        End Sub
        Public Sub Assign(source As UserLookAndFeel)
            If source Is Nothing Then Return
            SkinName = source.SkinName : Style = source.Style : UseDefaultLookAndFeel = source.UseDefaultLookAndFeel
        End Sub
    End Class

End Namespace

Namespace DevExpress.Skins
    Partial Public Class SkinPaddingEdges
        Public Property Top As Integer
        Public Property Bottom As Integer
        Public Property Left As Integer
        Public Property Right As Integer
        Public ReadOnly Property Height As Integer
            Get
                Return Top + Bottom
            End Get
        End Property
        Public ReadOnly Property Width As Integer
            Get
                Return Left + Right
            End Get
        End Property
    End Class

    Partial Public Class SkinColor
        Public Property BackColor As Color
        Public Property ForeColor As Color
    End Class

    Partial Public Class SkinElement
        Public Sub New(name As String)
            Me.ElementName = name
        End Sub
        Public ReadOnly Property ElementName As String
        Public ReadOnly Property ContentMargins As New SkinPaddingEdges
        Public ReadOnly Property Color As New SkinColor
        Public ReadOnly Property Properties As New Hashtable
        Public Property Size As Size
    End Class

    Partial Public Class SkinColors
        Private ReadOnly _colors As New Dictionary(Of String, Color)(StringComparer.OrdinalIgnoreCase)
        ''' <summary>A named colour: set ones first, else the system colour of that meaning.</summary>
        Default Public Property Item(name As String) As Color
            Get
                Dim c As Color
                If _colors.TryGetValue(name, c) Then Return c
                Select Case name.ToLowerInvariant()
                    Case "warning" : Return Color.DarkOrange
                    Case "critical" : Return Color.Red
                    Case "information", "question" : Return Color.RoyalBlue
                    Case "highlight" : Return SystemColors.Highlight
                    Case "highlighttext" : Return SystemColors.HighlightText
                    Case "highlightalternate" : Return Color.FromArgb(255, 214, 102)
                    Case "disabledcontrol" : Return SystemColors.Control
                    Case "disabledtext", "graytext" : Return SystemColors.GrayText
                    Case "infotext" : Return SystemColors.InfoText
                    Case "info" : Return SystemColors.Info
                    Case "control" : Return SystemColors.Control
                    Case "controltext" : Return SystemColors.ControlText
                    Case "window" : Return SystemColors.Window
                    Case "windowtext" : Return SystemColors.WindowText
                    Case "hottrackedcolor", "hottrackedforecolor" : Return SystemColors.HotTrack
                    Case Else
                        Dim k = Color.FromName(name)
                        Return If(k.IsKnownColor, k, SystemColors.Control)
                End Select
            End Get
            Set(value As Color)
                _colors(name) = value
            End Set
        End Property
    End Class

    ''' <summary>A skin: named elements, colours and properties.</summary>
    Partial Public Class Skin
        Private ReadOnly _elements As New Dictionary(Of String, SkinElement)(StringComparer.OrdinalIgnoreCase)
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String
        Public ReadOnly Property Colors As New SkinColors
        Public ReadOnly Property Properties As New Hashtable
        ''' <summary>
        ''' An element name the skin lacks yields a new empty element, which is kept and never
        ''' Nothing, unlike DevExpress, where the indexer returns null for an element the skin does
        ''' not define.
        ''' </summary>
        Default Public ReadOnly Property Item(elementName As String) As SkinElement
            Get
                Dim el As SkinElement = Nothing
                If Not _elements.TryGetValue(elementName, el) Then
                    el = New SkinElement(elementName)
                    _elements(elementName) = el
                End If
                Return el
            End Get
        End Property
        Public Function TranslateColor(c As Color) As Color
            If c.IsSystemColor Then Return Colors(c.Name)
            Return c
        End Function
    End Class

    Friend Module SkinStore
        Friend ReadOnly Skins As New Dictionary(Of String, Skin)
        Friend Function GetSkin(product As String) As Skin
            Dim s As Skin = Nothing
            If Not Skins.TryGetValue(product, s) Then
                s = New Skin(product)
                Skins(product) = s
            End If
            Return s
        End Function
    End Module

    Partial Public Class CommonSkins
        ''' <summary>
        ''' provider is ignored, so every call yields the same shared Common skin whatever skin is
        ''' active, while DevExpress returns the Common part of the skin the provider currently
        ''' uses.
        ''' </summary>
        Public Shared Function GetSkin(provider As Object) As Skin
            Return SkinStore.GetSkin("Common")
        End Function
    End Class

    Partial Public Class MetroUISkins
        Public Shared Function GetSkin(provider As Object) As Skin
            Return SkinStore.GetSkin("MetroUI")
        End Function
    End Class

    Partial Public Class SkinManager
        Public Shared ReadOnly Property [Default] As New SkinManager
        ''' <summary>
        ''' A fixed list of four names with no skin data behind them, unlike DevExpress, where this
        ''' list holds every registered skin.
        ''' </summary>
        Public ReadOnly Property Skins As New List(Of SkinContainer) From {
            New SkinContainer("Metropolis"), New SkinContainer("Office 2016 Colorful"), New SkinContainer("DevExpress Style"), New SkinContainer("Visual Studio 2013 Light")}
    End Class

    Partial Public Class SkinContainer
        Public Sub New(name As String)
            SkinName = name
        End Sub
        Public ReadOnly Property SkinName As String
    End Class
End Namespace

Namespace DevExpress.UserSkins
End Namespace
