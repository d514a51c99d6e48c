' velvatix.BO Forms: CellInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class CellInfo
        Inherits ExcelUIInfo

        Public Sub New()
        End Sub

        Public Property BackColor As Object

        Public Property CellAddress As String = String.Empty

        Public Property CellCoordinate As Object

        Public Property CellValue As Object

        Public Function CheckCellValidation(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CellInfo.CheckCellValidation: check cell validation")
        End Function

        Public Property Col As Object

        ''' <summary>The kind of editor (the UI's CtrlType value: 0 none/text, 1 check box, 7 combo, 10 label...).</summary>
        Public Function ControlType(ParamArray args As Object()) As Object
            Return _controlType
        End Function
        Public _controlType As Integer

        Public Property CurrentLookupTag As Object

        Public Property EditableV45 As Object

        Public Property ForeColor As Object

        Public Property Format As CellFormat = New CellFormat

        Public Property Formula As Object

        Public Property GetCellErrorMessage As Object

        Public Function GetCellErrorMessageHeader(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CellInfo.GetCellErrorMessageHeader: get cell error message header")
        End Function

        Public Function GetParamValue(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CellInfo.GetParamValue: get param value")
        End Function

        Public Property GetShortCommandForNew As String = String.Empty

        Public Property HavingNewConditionalFormat As Boolean = False

        Public Property IconName As String = String.Empty

        Public Property IsDirty As Object

        Public Property IsMultiValues As Boolean = False

        Public Property IsReadonly As Boolean = False

        Public Property IsValid As Object

        Public Property ItemDic As Object

        Public Property Items As Object

        Public Property LookupCode As String = String.Empty

        Public Property MappedToField As String

        Public Function Parse(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CellInfo.Parse: parse")
        End Function

        Public Property Row As Object

        Public Property Sheet As Object

        Public Property ShowErrorMessage As Object

        Public Property TemplateFormula As Object

        Public Property Text As String = String.Empty

        Public Property ValidationList As Object

        Public Property Value As Object

        Public Property _cellDataType As CellDataType = CellDataType.Text

        Public Property _tabGroup As Object

        Public Property _validationInfo As Object
    End Class

    ''' <summary>How a cell shows its value: number/date format text, wrapped (memo) and locked (read-only label).</summary>
    Public Class CellFormat
        Public Property Format As String = String.Empty
        Public Property WrapText As Boolean
        Public Property Locked As Boolean
    End Class

End Namespace
