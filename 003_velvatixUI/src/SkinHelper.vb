' Changes DevExpress Metro UI skin elements of the default look and feel at runtime and reads
' colours from the common skin. OverrideCurrentSkinByCode sets vertical content margins on three
' skin elements plus a group interval property. Header_Height reads back the ActionsBar margins,
' so its result depends on whether the override has already run.
Imports DevExpress.Skins
Imports DevExpress.LookAndFeel

''' <summary>
''' Sue it to set the gneric skin element as needed to avoid theme skin dependency
''' </summary>
''' <remarks></remarks>
Public Class SkinHelper

    Public Shared Sub OverrideCurrentSkinByCode()

        ' An exception ends the remaining adjustments silently, and any changes made before it
        ' stay applied.
        Try
            Dim el As SkinElement = GetMetroUISkin()("ActionsBar")
            el.ContentMargins.Top = 10
            el.ContentMargins.Bottom = 10

            ' This is the same skin GetMetroUISkin returns, fetched again for each element.
            Dim el2 As SkinElement = MetroUISkins.GetSkin(UserLookAndFeel.Default)("Header")
            el2.ContentMargins.Top = 10
            el2.ContentMargins.Bottom = 10

            Dim el3 As SkinElement = MetroUISkins.GetSkin(UserLookAndFeel.Default)("PageGroupItemHeader")
            el3.ContentMargins.Top = 10

            Dim main_skin = MetroUISkins.GetSkin(UserLookAndFeel.Default)
            ' The interval is set on the skin's property table, not on an element.
            main_skin.Properties("SlideGroupInterval") = 20

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    '''   Hacky approach to avoid hard coded header height
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Header_Height() As Integer
        ' This reads the live ActionsBar margins, so it reflects the values
        ' OverrideCurrentSkinByCode wrote only if that call came first.
        Dim el As SkinElement = GetMetroUISkin()("ActionsBar")
        Return el.ContentMargins.Height
    End Function

    Private Shared Function GetMetroUISkin() As Skin
        Return MetroUISkins.GetSkin(UserLookAndFeel.Default)
    End Function

    Shared Function TranslateColor2SkinColor(pColor As Color) As Color

        Dim sk As Skin = CommonSkins.GetSkin(UserLookAndFeel.Default)
        ' Maps an arbitrary colour through the common skin of the default look and feel.
        Dim ret As Color = sk.TranslateColor(pColor)
        Return ret

    End Function

    Shared Function GetCommonSkinColor(ByVal elementId As String) As Color

        'http://www.devexpress.com/Help/?document=XtraEditors/CustomDocument3500.htm

        Dim sk As Skin = CommonSkins.GetSkin(UserLookAndFeel.Default)
        ' elementId is meant to be one of the CommonSkinElementText constants, whose values equal
        ' their names.
        Return sk.Colors(elementId)

    End Function

    ''' <summary>
    ''' Colors for Common Skin
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CommonSkinElementText

        Public Const HighlightAlternate As String = "HighlightAlternate"
        Public Const DisabledControl As String = "DisabledControl"
        Public Const DisabledText As String = "DisabledText"
        Public Const Warning As String = "Warning"
        Public Const Critical As String = "Critical"
        Public Const InfoText As String = "InfoText"

        Public Const Control As String = "Control"
        Public Const ControlText As String = "ControlText"

        Public Const HighLight As String = "HighLight"
        Public Const HighLightText As String = "HighLightText"

        Public Const HighLightSearchText As String = "HighLightSearchText"

    End Class

End Class
