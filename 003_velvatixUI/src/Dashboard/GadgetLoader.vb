' Turns a gadget type name and an ID into a live IGadget, either by loading the gadget's stored
' settings, by building it from supplied XML settings and saving them, or by only constructing it.
' All three methods accept the same seventeen gadget kinds, and each kind answers to two names:
' the gadget class's full type name and its layout item class's full type name. Nothing is cached
' or shared between calls; every call builds a fresh instance. An exception raised while building,
' reading or saving becomes an ErrorGadget carrying the message, while an unrecognised type name
' yields Nothing, so callers must handle both outcomes.
Namespace Dashboard
''' <summary>
''' Holds only Shared functions and no fields. A new gadget kind has to be added as a case in all
''' three methods, or it will load but not be creatable, or the reverse.
''' </summary>
Public Class GadgetLoader
    ''' <summary>
    ''' Constructs the matching gadget with the ID and then has it read its own stored settings for
    ''' that same ID. The result reflects what was saved earlier, for example by the three-argument
    ''' CreateGadget.
    ''' </summary>
    Public Shared Function LoadGadget(ByVal GadgetType As String, ByVal GadgetID As String) As IGadget
        Try
            ' Cases compare against GetType(...).ToString, which is the namespace-qualified type
            ' name, so a bare class name such as "TextGadget" matches no case and falls through to
            ' Nothing.
            Select Case GadgetType
                ' Either name selects the same class. Passing
                ' GetType(MapGadgetLayoutItem).ToString still builds a MapGadget, never a layout
                ' item, so a type name stored from the layout side loads the same gadget.
                Case GetType(MapGadget).ToString, GetType(MapGadgetLayoutItem).ToString
                    ' The constructor runs before the settings read. If ReadGadgetSettingFromRFMSC
                    ' throws, the half-built gadget is dropped and the Catch returns an
                    ' ErrorGadget in its place.
                    Dim gd As New MapGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case GetType(HyperLinkGadget).ToString, GetType(HyperLinkGadgetLayoutItem).ToString
                    Dim gd As New HyperLinkGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case GetType(RangeControlGadget).ToString, GetType(RangeControlGadgetLayoutItem).ToString
                    Dim gd As New RangeControlGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case GetType(ButtonGadget).ToString, GetType(ButtonGadgetLayoutItem).ToString
                    Dim gd As New ButtonGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd

                Case GetType(TextGadget).ToString, GetType(TextGadgetLayoutItem).ToString
                    Dim gd As New TextGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case GetType(TileGadget).ToString, GetType(TileGadgetLayoutItem).ToString
                    Dim gd As New TileGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case GetType(BrowserGadget).ToString, GetType(BrowserGadgetLayoutItem).ToString
                    Dim gd As New BrowserGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case GetType(TreeGadget).ToString, GetType(TreeGadgetLayoutItem).ToString
                    Dim gd As New TreeGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case GetType(GridLVGadget).ToString, GetType(GridLVGadgetLayoutItem).ToString
                    Dim gd As New GridLVGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case GetType(BandGridGadget).ToString, GetType(BandGridGadgetLayoutItem).ToString
                    Dim gd As New BandGridGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case GetType(GaugeGadget).ToString, GetType(GaugeGadgetLayoutItem).ToString
                    Dim gd As New GaugeGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                ' Besides the two type names, the literal name velvatix.UI.Gadget.ChartGadget is
                ' accepted so records stored under that name still load. Only the Chart, Grid,
                ' Excel and Spread cases have such literals, and only in LoadGadget; both
                ' CreateGadget overloads reject them and return Nothing.
                Case "velvatix.UI.Gadget.ChartGadget", GetType(ChartGadget).ToString, GetType(ChartGadgetLayoutItem).ToString
                    Dim gd As New ChartGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case GetType(ListGadget).ToString, GetType(ListGadgetLayoutItem).ToString
                    Dim gd As New ListGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case "velvatix.UI.Gadget.GridGadget", GetType(GridGadget).ToString, GetType(GridGadgetLayoutItem).ToString
                    Dim gd As New GridGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case "velvatix.UI.Gadget.ExcelGadget", GetType(ExcelGadget).ToString, GetType(ExcelGadgetLayoutItem).ToString
                    Dim gd As New ExcelGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case GetType(PivotGadget).ToString, GetType(PivotGadgetLayoutItem).ToString
                    Dim gd As New PivotGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd
                Case "velvatix.UI.Gadget.SpreadGadget", GetType(SpreadGadget).ToString, GetType(SpreadGadgetLayoutItem).ToString
                    Dim gd As New SpreadGadget(GadgetID)
                    gd.ReadGadgetSettingFromRFMSC(GadgetID)
                    Return gd

            End Select
        Catch ex As Exception
            ' Any exception from a constructor or a settings read lands here. The caller receives
            ' a non-Nothing ErrorGadget whose _errorMessage holds only ex.Message; the exception
            ' type and stack trace are not kept.
            Dim gd As New ErrorGadget
            gd._errorMessage = ex.Message
            Return gd
        End Try
        ' Reached only when no case matched, because every case returns from inside the Try. An
        ' unknown type name therefore gives Nothing rather than an ErrorGadget.
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the gadget, applies pSettings through SetContent and then calls SaveGadgetSettings,
    ''' so the settings are in place before they are persisted. Unlike LoadGadget, this overload
    ''' does not read any previously stored settings.
    ''' </summary>
    Public Shared Function CreateGadget(ByVal GadgetType As String, ByVal GadgetID As String, ByVal pSettings As XElement) As IGadget
        Try
            Select Case GadgetType
                ' The same name pairs as in LoadGadget are matched here, but without the extra
                ' literal names that LoadGadget accepts.
                Case GetType(MapGadget).ToString, GetType(MapGadgetLayoutItem).ToString
                    Dim gd As New MapGadget(GadgetID)
                    ' The ID is passed both to the constructor and to SetContent, so both calls
                    ' receive the same identifier for the new gadget.
                    gd.SetContent(GadgetID, pSettings)
                    ' The save must follow SetContent; reversing the two calls would persist the
                    ' gadget before pSettings had been applied to it.
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(HyperLinkGadget).ToString, GetType(HyperLinkGadgetLayoutItem).ToString
                    Dim gd As New HyperLinkGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(RangeControlGadget).ToString, GetType(RangeControlGadgetLayoutItem).ToString
                    Dim gd As New RangeControlGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(ButtonGadget).ToString, GetType(ButtonGadgetLayoutItem).ToString
                    Dim gd As New ButtonGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(TextGadget).ToString, GetType(TextGadgetLayoutItem).ToString
                    Dim gd As New TextGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(TileGadget).ToString, GetType(TileGadgetLayoutItem).ToString
                    Dim gd As New TileGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(BrowserGadget).ToString, GetType(BrowserGadgetLayoutItem).ToString
                    Dim gd As New BrowserGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(TreeGadget).ToString, GetType(TreeGadgetLayoutItem).ToString
                    Dim gd As New TreeGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(GridLVGadget).ToString, GetType(GridLVGadgetLayoutItem).ToString
                    Dim gd As New GridLVGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(BandGridGadget).ToString, GetType(BandGridGadgetLayoutItem).ToString
                    Dim gd As New BandGridGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(GaugeGadget).ToString, GetType(GaugeGadgetLayoutItem).ToString
                    Dim gd As New GaugeGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                ' A Chart gadget created here is matched only by its two type names, while
                ' LoadGadget also accepts its older literal name.
                Case GetType(ChartGadget).ToString, GetType(ChartGadgetLayoutItem).ToString
                    Dim gd As New ChartGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(ListGadget).ToString, GetType(ListGadgetLayoutItem).ToString
                    Dim gd As New ListGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(GridGadget).ToString, GetType(GridGadgetLayoutItem).ToString
                    Dim gd As New GridGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(ExcelGadget).ToString, GetType(ExcelGadgetLayoutItem).ToString
                    Dim gd As New ExcelGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(PivotGadget).ToString, GetType(PivotGadgetLayoutItem).ToString
                    Dim gd As New PivotGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd
                Case GetType(SpreadGadget).ToString, GetType(SpreadGadgetLayoutItem).ToString
                    Dim gd As New SpreadGadget(GadgetID)
                    gd.SetContent(GadgetID, pSettings)
                    gd.SaveGadgetSettings()
                    Return gd

            End Select
        Catch ex As Exception
            ' Exceptions from the constructor, SetContent or SaveGadgetSettings all end here. An
            ' exception raised during the save still yields an ErrorGadget, even though SetContent
            ' has already run on the discarded instance.
            Dim gd As New ErrorGadget
            gd._errorMessage = ex.Message
            Return gd
        End Try
        ' Only an unmatched GadgetType reaches this line and returns Nothing. Every matched case
        ' either returns its gadget or throws into the Catch.
        Return Nothing
    End Function


    ''' <summary>
    ''' Only constructs the gadget for the ID. It neither reads stored settings nor applies or saves
    ''' any, so the instance holds just what its constructor sets up. Callers that need settings
    ''' must use LoadGadget or the three-argument overload.
    ''' </summary>
    Public Shared Function CreateGadget(ByVal GadgetType As String, ByVal GadgetID As String) As IGadget
        Try
            ' Starting at Nothing makes an unmatched type name fall through the Select and return
            ' Nothing, the same result the other two methods give for unknown names.
            Dim gd As IGadget = Nothing
            ' Unlike the other methods, each case only assigns gd, and the single Return after the
            ' Select serves every case.
            Select Case GadgetType
                Case GetType(MapGadget).ToString, GetType(MapGadgetLayoutItem).ToString
                    gd = New MapGadget(GadgetID)
                Case GetType(HyperLinkGadget).ToString, GetType(HyperLinkGadgetLayoutItem).ToString
                    gd = New HyperLinkGadget(GadgetID)
                Case GetType(RangeControlGadget).ToString, GetType(RangeControlGadgetLayoutItem).ToString
                    gd = New RangeControlGadget(GadgetID)
                Case GetType(ButtonGadget).ToString, GetType(ButtonGadgetLayoutItem).ToString
                    gd = New ButtonGadget(GadgetID)
                Case GetType(TextGadget).ToString, GetType(TextGadgetLayoutItem).ToString
                    gd = New TextGadget(GadgetID)
                Case GetType(TileGadget).ToString, GetType(TileGadgetLayoutItem).ToString
                    gd = New TileGadget(GadgetID)
                Case GetType(BrowserGadget).ToString, GetType(BrowserGadgetLayoutItem).ToString
                    gd = New BrowserGadget(GadgetID)
                Case GetType(TreeGadget).ToString, GetType(TreeGadgetLayoutItem).ToString
                    gd = New TreeGadget(GadgetID)
                Case GetType(GridLVGadget).ToString, GetType(GridLVGadgetLayoutItem).ToString
                    gd = New GridLVGadget(GadgetID)
                Case GetType(BandGridGadget).ToString, GetType(BandGridGadgetLayoutItem).ToString
                    gd = New BandGridGadget(GadgetID)
                Case GetType(GaugeGadget).ToString, GetType(GaugeGadgetLayoutItem).ToString
                    gd = New GaugeGadget(GadgetID)
                Case GetType(ChartGadget).ToString, GetType(ChartGadgetLayoutItem).ToString
                    gd = New ChartGadget(GadgetID)
                Case GetType(ListGadget).ToString, GetType(ListGadgetLayoutItem).ToString
                    gd = New ListGadget(GadgetID)
                Case GetType(GridGadget).ToString, GetType(GridGadgetLayoutItem).ToString
                    gd = New GridGadget(GadgetID)
                Case GetType(ExcelGadget).ToString, GetType(ExcelGadgetLayoutItem).ToString
                    gd = New ExcelGadget(GadgetID)
                Case GetType(PivotGadget).ToString, GetType(PivotGadgetLayoutItem).ToString
                    gd = New PivotGadget(GadgetID)
                Case GetType(SpreadGadget).ToString, GetType(SpreadGadgetLayoutItem).ToString
                    gd = New SpreadGadget(GadgetID)

            End Select
            ' The Return sits inside the Try, so a constructor exception never reaches it and is
            ' handled by the Catch instead.
            Return gd
        Catch ex As Exception
            ' Here only a gadget constructor can have thrown, since no settings are read or saved.
            ' The ErrorGadget again carries only the message text.
            Dim gd As New ErrorGadget
            gd._errorMessage = ex.Message
            Return gd
        End Try
    End Function

End Class
End Namespace
