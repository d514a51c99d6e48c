' Declares enumerations for sparkline styles, aggregates, edit states, posting modes and layout
' storage, plus the IGadget contract for gadgets that refresh and keep XML settings.
Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports velvatix.Helper
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraSpreadsheet
Imports System.ComponentModel
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid


Public Enum SparklineStype
    Area
    Line
    Winloss
    ''' <summary>
    ''' Bar is fixed at 4, so Area, Line and Winloss take 0, 1 and 2, and 3 goes unassigned.
    ''' </summary>
    Bar = 4
End Enum

''' <summary>
''' Values are explicit and out of order, so Count is 3 and Average 4; map by number, never by
''' position.
''' </summary>
Public Enum AggregateFunction As Integer
    Sum = 0
    Count = 3
    None = 6
    Average = 4
    Min = 1
    Max = 2
End Enum

Friend Enum BOEditMode As Integer
    Blank = 0
    ViewBO = 1
    CreatingBO = 2
    EditingBO = 3
    SavedBO = 4
    DeletingBO = 5
    DeletedBO = 6
End Enum

Public Enum PostingMode
    PreviewOnly
    ExternalFile
    FormData
End Enum

Public Enum LayoutKeeper
    LocalFile
    Entity
    Registry
    EntityDB
    SystemRegistry
    NA = 9
End Enum

Public Interface IGadget
    ReadOnly Property GadgetID As String
    ReadOnly Property GadgetCode As String
    Property Title As String
    Function GetGadgetType() As String
    Sub RefreshGadget()
    Sub LoadGadget()
    Sub InvalidateCache()
    Function FlexcelOutput(target As String) As String
    Function Template() As String
    Function GetMonitoringVariables() As List(Of String)
    Function SaveSettingToXML() As XElement
    ''' <summary>
    ''' Settings are saved as an XElement but restored from a string, so callers convert between the
    ''' two.
    ''' </summary>
    Sub RestoreSettingFromXML(settingXml As String)

End Interface
