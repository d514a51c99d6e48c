' Turns a CellInfo's control type into a form editor, a grid-cell repository item, or a layout
' item wrapping an editor, and wraps grids and tree lists in layout items for a TableRangeInfo.
' BuildLayoutControlItem calls GetEditor, then picks the layout item class from the editor's type
' and sets its name and localized caption. GetEditor and GetRepositoryItem follow similar
' control-type rules but differ on a few kinds. Both fall back to a field's Format flags and
' lookup code when no fixed type matches.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraLayout
Imports velvatix.BO.Forms
Imports velvatix.Helper
Namespace Forms
Public Class velvatixEditorFactory
    ''' <summary>
    ''' When forceType is not None, it replaces info.ControlType in GetEditor and also changes the
    ''' item's name prefix.
    ''' </summary>
    Public Shared Function BuildLayoutControlItem(info As CellInfo, Optional forceType As CtrlType = CtrlType.None) As LayoutControlItem
        Dim editor = GetEditor(info, forceType)
        Dim result As LayoutControlItem
        ' Editor classes with their own layout item get the matching item subclass; every other
        ' editor gets a plain LayoutControlItem.
        If TypeOf editor Is velvatixButtonEdit Then
            result = New velvatixButtonEditLayoutItem
        ElseIf TypeOf editor Is velvatixCombo Then
            result = New velvatixComboLayoutItem()
        ElseIf TypeOf editor Is velvatixCheckBox Then
            result = New velvatixCheckBoxLayoutItem
        ElseIf TypeOf editor Is velvatixRadio Then
            result = New velvatixRadioLayoutItem
        ElseIf TypeOf editor Is velvatixLabel Then
            result = New velvatixLabelLayoutItem
        Else
            result = New LayoutControlItem
        End If
        ' A forced check box gets a distinct name so it can sit next to the field's ordinary item:
        ' field "Active" gives "lcichkActive" instead of "lciActive".
        If forceType = CtrlType.CheckBox Then
            result.Name = String.Format("lcichk{0}", info.Name)
        Else
            result.Name = String.Format("lci{0}", info.Name)
        End If

        ' The caption key is MappedToField, with Name as the fallback through StrUtilities.Nz, and
        ' is localized on the next line but one.
        result.CustomizationFormText = StrUtilities.Nz(info.MappedToField, info.Name)
        result.AppearanceItemCaption.TextOptions.VAlignment = VertAlignment.Top
        result.Text = SatResourceProxy.ResStr(result.CustomizationFormText)
        result.Control = editor
        ' Whether the caption shows is decided by the editor itself.
        result.TextVisible = editor.TextVisible
        result.ImageToTextDistance = FormGlobalParameters.ImageToTextDistance
        Return result
    End Function

    ''' <summary>
    ''' Fixed control types return at once; only the remaining kinds consult the field's format and
    ''' lookup code.
    ''' </summary>
    Public Shared Function GetEditor(info As CellInfo, Optional forceType As CtrlType = CtrlType.None) As IpbsEditor
        Dim editor As IpbsEditor

        If info Is Nothing Then Return Nothing

        Dim eckind = info.ControlType
        ' forceType wins over the type stored in the cell info.
        If forceType <> CtrlType.None Then eckind = forceType
        If eckind = CtrlType.CheckBox Then
            editor = velvatixCheckBox.CreateCheckBox(info)
            Return editor
        End If

        If eckind = CtrlType.RADIO Then
            editor = velvatixRadio.CreateRadio(info)
            Return editor
        End If

        If eckind = CtrlType.Progress Then
            editor = velvatixProgress.CreateBar(info)
            Return editor
        End If


        If eckind = CtrlType.PICTURE Then
            editor = velvatixPicture.CreatePicture(info)
            Return editor
        End If
        If eckind = CtrlType.LINK Then
            editor = velvatixLink.CreateLinkEdit(info)
            Return editor
        End If
        If eckind = CtrlType.BUTTON Then
            editor = velvatixButton.CreateButton(info)
            Return editor
        End If

        If eckind = CtrlType.COMBO Then
            editor = velvatixCombo.CreateCombo(info)
            Return editor
        End If
        ' A PUSHBUTTON field gets a read-only text edit, not a button.
        If eckind = CtrlType.PUSHBUTTON Then
            editor = velvatixTextEdit.CreateReadOnlyTextEdit(info)
            Return editor
        End If

        Select Case eckind
            Case CtrlType.UNDEFINED, CtrlType.LABEL
                editor = velvatixLabel.CreateLable(info)
            Case Else
                ' For the remaining kinds, a locked field always gets a label whether or not it
                ' wraps, and an unlocked wrapping field gets a memo box.
                If info.Format.WrapText Then
                    If info.Format.Locked Then
                        editor = velvatixLabel.CreateLable(info)
                    Else
                        editor = velvatixMemoBox.CreateMemoBox(info)
                    End If
                Else
                    If info.Format.Locked Then
                        editor = velvatixLabel.CreateLable(info)
                    Else
                        ' The "Month" match ignores case; a field with no LookupCode gets a button edit.
                        If String.Equals(info.LookupCode, "Month", StringComparison.OrdinalIgnoreCase) Then
                            editor = velvatixMonthEdit.CreateMonthEdit(info)
                        Else
                            editor = velvatixButtonEdit.CreateButtonEdit(info)
                        End If
                    End If
                End If
        End Select
        Return editor
    End Function


    ''' <summary>
    ''' The grid-cell counterpart of GetEditor, without forceType. Nothing is returned for CheckBox,
    ''' BUTTON and UNDEFINED fields and for locked fields, so no repository item is supplied for
    ''' them.
    ''' </summary>
    Public Shared Function GetRepositoryItem(info As CellInfo) As RepositoryItem
        If info Is Nothing Then Return Nothing
        Dim result As RepositoryItem = Nothing

        Dim eckind = info.ControlType()


        If eckind = CtrlType.CheckBox Then
            Return Nothing
        ElseIf eckind = CtrlType.RADIO Then
            result = New riRadio(info)
        ElseIf eckind = CtrlType.Progress Then
            result = New riProgress(info)
        ElseIf eckind = CtrlType.PICTURE Then
            result = New riPicture(info)
        ElseIf eckind = CtrlType.LINK Then
            result = New riLink(info)
        ElseIf eckind = CtrlType.BUTTON Then
            Return Nothing
        ElseIf eckind = CtrlType.COMBO Then
            result = New riCombo(info)
        ElseIf eckind = CtrlType.UNDEFINED Then
            Return Nothing
        Else
            ' LABEL and PUSHBUTTON reach this branch, unlike in GetEditor, and are handled like
            ' any other field by their locked and wrap flags.
            If info.Format.WrapText Then
                If info.Format.Locked Then
                Else
                    result = New riMemoBox(info)
                End If

            Else
                If info.Format.Locked Then
                Else
                    ' Unlike GetEditor, a button edit needs a LookupCode or an Items list; a field
                    ' with neither gets a plain text edit.
                    If Not String.IsNullOrEmpty(info.LookupCode) OrElse info.Items IsNot Nothing Then
                        If String.Equals(info.LookupCode, "Month", StringComparison.OrdinalIgnoreCase) Then
                            result = New riMonthEdit(info)
                        Else
                            result = New riButtonEdit(info)
                        End If
                    Else
                        result = New riTextEdit(info)
                    End If

                End If

            End If
        End If
        Return result
    End Function


    ''' <summary>
    ''' The caption key is info._nameRange with Name as the fallback; the caption is hidden but
    ''' still localized.
    ''' </summary>
    Public Shared Function BuildGridLayoutcontrolItem(info As TableRangeInfo) As LayoutControlItem
        Dim LayoutGrouppbsGrid = New velvatixGridLayoutItem()
        LayoutGrouppbsGrid.Name = String.Format("lcig{0}", info.ToString)
        LayoutGrouppbsGrid.CustomizationFormText = StrUtilities.Nz(info._nameRange, info.Name)
        LayoutGrouppbsGrid.Text = SatResourceProxy.ResStr(LayoutGrouppbsGrid.CustomizationFormText)
        Dim editor = velvatixGrid.CreateGrid(info)
        LayoutGrouppbsGrid.Control = editor
        LayoutGrouppbsGrid.TextVisible = False
        Return LayoutGrouppbsGrid
    End Function

    ''' <summary>
    ''' Tree-list variant of BuildGridLayoutcontrolItem, named with the "lcit" prefix.
    ''' </summary>
    Public Shared Function BuildTreeLayoutControlItem(info As TableRangeInfo) As LayoutControlItem
        Dim LayoutGrouppbsGrid = New velvatixTreeListLayoutItem()
        LayoutGrouppbsGrid.Name = String.Format("lcit{0}", info.ToString)
        LayoutGrouppbsGrid.CustomizationFormText = StrUtilities.Nz(info._nameRange, info.Name)
        LayoutGrouppbsGrid.Text = SatResourceProxy.ResStr(LayoutGrouppbsGrid.CustomizationFormText)
        Dim editor = velvatixTreeList.CreateTree(info)
        LayoutGrouppbsGrid.Control = editor
        LayoutGrouppbsGrid.TextVisible = False
        Return LayoutGrouppbsGrid
    End Function
End Class
End Namespace
