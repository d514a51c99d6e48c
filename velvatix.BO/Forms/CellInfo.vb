' velvatix.BO Forms: CellInfo as its callers in velvatix.UI use it; members that no job reaches yet say what they are for.

Namespace BO.Forms

    Partial Public Class CellInfo
        Inherits ExcelUIInfo

        Public Sub New()
        End Sub

        Public Sub New(arg0 As Object, ParamArray args As Object())
            Throw New NotImplementedException("CellInfo: building a cell info from given values")
        End Sub

        Public Property BackColor As Object

        Public Property CellAddress As Object

        Public Property CellCoordinate As Object

        Public Property CellValue As Object

        Public Function CheckCellValidation(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CellInfo.CheckCellValidation: check cell validation")
        End Function

        Public Property Col As Object

        Public Function ControlType(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CellInfo.ControlType: control type")
        End Function

        Public Property CurrentLookupTag As Object

        Public Property EditableV45 As Object

        Public Property ForeColor As Object

        Public Property Format As Object

        Public Property Formula As Object

        Public Property GetCellErrorMessage As Object

        Public Function GetCellErrorMessageHeader(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CellInfo.GetCellErrorMessageHeader: get cell error message header")
        End Function

        Public Function GetParamValue(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CellInfo.GetParamValue: get param value")
        End Function

        Public Property GetShortCommandForNew As Object

        Public Property HavingNewConditionalFormat As Object

        Public Property IconName As Object

        Public Property IsDirty As Object

        Public Property IsMultiValues As Object

        Public Property IsReadonly As Object

        Public Property IsValid As Object

        Public Property ItemDic As Object

        Public Property Items As Object

        Public Property LookupCode As Object

        Public Property MappedToField As Object

        Public Property Name As Object

        Public Function Parse(ParamArray args As Object()) As Object
            Throw New NotImplementedException("CellInfo.Parse: parse")
        End Function

        Public Property Row As Object

        Public Property Sheet As Object

        Public Property ShowErrorMessage As Object

        Public Property TemplateFormula As Object

        Public Property Text As Object

        Public Property ValidationList As Object

        Public Property Value As Object

        Public Property _cellDataType As Object

        Public Property _tabGroup As Object

        Public Property _validationInfo As Object
    End Class

End Namespace
