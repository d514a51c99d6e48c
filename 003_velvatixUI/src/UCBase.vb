' Declares the shared contracts for hosted parts: a host that launches commands, raises alerts,
' closes parts and finds them; controls and editors that save and restore XML settings. UCBase is
' the user control that parts derive from, and FindPart hands one back.
#Region "imports"

Imports DevExpress.XtraBars.Docking2010.Views.WindowsUI
Imports velvatix.Helper
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Docking2010
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraSpreadsheet
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid

#End Region

Public Delegate Sub Invalidate()
Public Delegate Sub CallBackDelegate()
Public Interface IContainerHost
    Sub LaunchCmd(pActivator As BaseTile)
    ''' <summary>
    ''' The closing handler defaults to Nothing, so callers that need no closing notice pass only
    ''' the command arguments.
    ''' </summary>
    Sub LaunchCmd(CmdArgs As velvatixCmdArgs, Optional FormClosingHandler As FormClosingEventHandler = Nothing)
    Sub Alert(Args As velvatixCmdArgs)
    Sub PartClose(part As DevExpress.XtraBars.Docking2010.Views.WindowsUI.IContentContainer)
    Function FindPart(CmdArgs As velvatixCmdArgs) As UCBase
End Interface


Public Interface IpbsControl
    Function GetIdValue() As String
    ''' <summary>
    ''' RestoreSettings takes back the XElement that SaveSettings returns, so both must agree on the
    ''' element layout.
    ''' </summary>
    Function SaveSettings() As XElement
    Sub RestoreSettings(Xml As XElement)
    Function GetCoreControl() As Object
    Sub SaveState()
    Sub LoadState()
    Sub Translate()
End Interface

Public Interface IpbsEditor
    Property Editable As Boolean
    Function GetValueID() As String
    Property MyCellinfo As BO.Forms.CellInfo
    Property Value As String
    Sub UpdateControlValue()
    Function TextVisible() As Boolean
    Function SaveSettings() As XElement
    Sub RestoreSettings(ele As XElement)
    Sub SettingsAfterRestoring()
End Interface


Public Class UCBase
    Inherits XtraUserControl
    Implements ISupportNavigation

End Class
