' Shows and edits one business object through a shared BindingSource that feeds the layout
' control, the error provider and the field editors. The constructor binds a sample object from
' the form info. AddFormControl then builds one bound editor per single field, turns the key-field
' editors into lookup inputs, and adds a grid per list field. BindBO later swaps in a real object
' and refreshes the editors and grids. When focus leaves the key editors, their values are joined
' into one key, and the form rebinds to a clone of the current object carrying that key.
Imports velvatix.BO
Imports velvatix.BO.Forms
Imports velvatix.Helper
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports velvatix.UI.Extensions
Namespace Forms
Public Class BOUserForm
    Inherits UserForm

    ''' <summary>
    ''' The single source for all field bindings; BindBO replaces its DataSource rather than
    ''' rebuilding the editors.
    ''' </summary>
    Friend _bindingSource As New BindingSource
    ''' <summary>
    ''' Filled by CorrectBindingForKeyFields in key order, which fixes the order of the values
    ''' joined in EnterEditor.
    ''' </summary>
    Private _keyEditors As New List(Of IpbsEditor)
    ''' <summary>
    ''' Built once from the sample object by GetSingleFields and reused afterwards.
    ''' </summary>
    Private _fieldInfos As List(Of CellInfo)
    ''' <summary>
    ''' Built once by GetListFields from whatever object is bound when it is first called.
    ''' </summary>
    Private _listInfos As List(Of TableRangeInfo)

    Public Overrides Function GetFormVariables() As System.Collections.Generic.Dictionary(Of String, Object)
        Return velvatix.BO.BOFactory.Obj2Dictionary_Obj(_bindingSource.DataSource)
    End Function

    Public Sub New(FormInfo As BO.PBFInfo)
        InitializeComponent()
        FLC.OptionsCustomizationForm.ShowPropertyGrid = True
        _pbfInfo = FormInfo
        ' The sample object gives the editors something to bind to before BindBO supplies real
        ' data.
        Dim aBO = FormInfo.GetSampleObject()
        _bindingSource.DataSource = aBO
        FLC.DataSource = _bindingSource
        DxErrorProvider1.DataSource = _bindingSource
    End Sub
    Public Sub BindBO(pBO As Object)
        ' Binding is suspended while the data source, layout control and error provider are
        ' repointed, so no binding sees a half-switched source.
        _bindingSource.SuspendBinding()
        _bindingSource.DataSource = pBO
        FLC.DataSource = _bindingSource
        DxErrorProvider1.DataSource = _bindingSource
        _bindingSource.ResumeBinding()
        ' Each editor binding is re-read explicitly so every control shows the new object's
        ' values, including key editors whose bindings never write back.
        For Each ed In GetMyEditors().Values.OfType(Of Control)()
            For Each b As Binding In ed.DataBindings
                b.ReadValue()
            Next
        Next
        ' A grid shows the list field of the bound object (its rows are the list's items).
        For Each grd In GetMyEditors().Values.OfType(Of velvatixGrid)()
            ' The grid's list is found by reflection on the property named like the grid; if pBO
            ' is Nothing or has no such property, the grid keeps its previous data source.
            Dim fld = If(pBO Is Nothing, Nothing, pBO.GetType().GetProperty(Convert.ToString(grd.MyGridInfo.Name)))
            If fld IsNot Nothing Then grd.DataSource = fld.GetValue(pBO, Nothing)
        Next
    End Sub
    Public Sub AmendBO(pBO As Object)
        ' Same as BindBO, but it also clears the read-only flag so the bound object can be edited.
        BindBO(pBO)
        _isReadonly = False
    End Sub
    ''' <summary>
    ''' Update key field edit value will not change the bind Business Object. Need to set mannully.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CorrectBindingForKeyFields()
        Dim keys = velvatix.BO.BOFactory.GetKeys(_pbfInfo.ObjectClassID)
        Dim dict = GetMyEditors()
        For Each k In keys
            Dim digit As IpbsEditor
            If dict.ContainsKey(k) Then
                ' With update mode Never, a typed key stays in the editor only; EnterEditor and
                ' KeysEntered turn it into a different bound object instead of renaming the
                ' current one.
                Dim FieldEdit As Control = TryCast(dict(k), Control)
                If Not FieldEdit Is Nothing Then
                    For Each b As Binding In FieldEdit.DataBindings
                        b.DataSourceUpdateMode = DataSourceUpdateMode.Never
                    Next
                End If
                digit = dict(k)

                If Not digit Is Nothing Then
                    ' Key editors are made editable regardless of how the field's editor was
                    ' built.
                    digit.Editable = True
                End If
                _keyEditors.Add(digit)
            End If

        Next
    End Sub


    Public Overrides Sub EnterEditor(editor As IpbsEditor)

        ' The combined key is sent only when focus moves from a key editor to a non-key editor;
        ' moving between key editors does nothing. Example: key editors holding "A" and "12" yield
        ' "A:12". The check runs before MyBase.EnterEditor.
        If _keyEditors.Count > 0 Then
            If _keyEditors.Contains(_currentEditor) Then
                If _keyEditors.Contains(editor) Then
                Else
                    Dim keys = String.Join(":", _keyEditors.Select(Function(box) box.Value).ToArray)
                    KeysEntered(keys)
                End If
            End If
        End If
        MyBase.EnterEditor(editor)
    End Sub
    ''' <summary>
    ''' Change current business object to another object with entered key values.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub KeysEntered(pCombinedKey As String)
        Try
            Dim aBO As BO.LA.NA
            aBO = TryCast(_bindingSource.Current, BO.LA.NA)
            ' Re-entering an unchanged key leaves the current object bound.
            If aBO.ToString.Equals(pCombinedKey) Then Return
            ' The current object is cloned under the new key and the clone is bound, so the
            ' previous object is no longer shown.
            Dim cloned = aBO.CloneNA(pCombinedKey)
            BindBO(cloned)
        Catch ex As Exception
            ' Any failure, including a current item that is not a BO.LA.NA, is shown through the
            ' nearest UCBase parent; with no such parent it is dropped.
            Dim PBase = Me.GetParent(Of UCBase)()
            If Not PBase Is Nothing Then PBase.Alert(ex.CreateVelvatixCmdArg)
        End Try
    End Sub

    Private Function GetSingleFields() As List(Of CellInfo)
        ' Fields come from the sample object in the form info, so the editor set doesn't depend on
        ' which object is bound later.
        If _fieldInfos Is Nothing Then
            _fieldInfos = New List(Of CellInfo)
            Dim reader As New ObjectInfoReader(_pbfInfo.GetSampleObject)
            For Each f In reader.GetSingleFieldInfos
                _fieldInfos.Add(f)
            Next
        End If
        Return _fieldInfos
    End Function
    Private Function GetListFields() As List(Of TableRangeInfo)
        If _listInfos Is Nothing Then
            Dim o = _bindingSource.DataSource
            _listInfos = New List(Of TableRangeInfo)
            Dim reader As New ObjectInfoReader(o)
            For Each f In reader.GetGridInfos
                _listInfos.Add(f)
            Next
        End If
        Return _listInfos

    End Function
    Protected Overrides Sub AddFormControl()

        MyBase.AddFormControl()
        For Each ef In GetSingleFields()
            Dim nl = AddNewLayoutItem(ef)
            Dim newname As String
            If Not nl.Control Is Nothing Then newname = nl.Control.Name
            _myLayoutControlItems.Add(nl)
        Next
        ' This runs after the single-field editors are added, since it can only adjust key editors
        ' that already exist; grids are added afterwards.
        CorrectBindingForKeyFields()
        For Each gr In GetListFields()
            Dim nl = AddNewGridLayoutItem(gr)
            Dim newname As String
            If Not nl.Control Is Nothing Then newname = nl.Control.Name
            _myLayoutControlItems.Add(nl)
        Next
    End Sub
    Private Function AddNewLayoutItem(info As CellInfo) As LayoutControlItem
        Dim ctrl As Control

        Dim LayoutControlItem = velvatixEditorFactory.BuildLayoutControlItem(info)
        ctrl = LayoutControlItem.Control
        Dim edit = TryCast(ctrl, BaseEdit)

        If Not edit Is Nothing Then
            ' A check box here shows a Boolean field, which has no empty (grayed) state.
            If TypeOf edit Is CheckEdit Then
                CType(edit, CheckEdit).Properties.AllowGrayed = False
                edit.UpdateDisplayText()
            End If
            ' Formatting is on and both directions update on property change, so edits reach the
            ' object immediately; key editors are later switched to Never.
            Dim bind = New Binding("EditValue", _bindingSource, info.Name, True, DataSourceUpdateMode.OnPropertyChanged)
            bind.ControlUpdateMode = ControlUpdateMode.OnPropertyChanged
            edit.DataBindings.Add(bind)
        End If
        FLC.AddItem(LayoutControlItem)
        Return LayoutControlItem
    End Function
    Private Function AddNewGridLayoutItem(info As TableRangeInfo) As LayoutControlItem
        Dim LayoutGrouppbsGrid = New LayoutControlItem()

        ' Grid items are named with the "lcig" prefix followed by info.ToString.
        LayoutGrouppbsGrid.Name = String.Format("lcig{0}", info.ToString)
        LayoutGrouppbsGrid.CustomizationFormText = info.Name
        LayoutGrouppbsGrid.TextVisible = False

        ' The caption is localized even though TextVisible is False.
        LayoutGrouppbsGrid.Text = SatResourceProxy.ResStr(LayoutGrouppbsGrid.CustomizationFormText)

        Dim ctrl = velvatixGrid.CreateGrid(info)
        LayoutGrouppbsGrid.Control = ctrl
        FLC.AddItem(LayoutGrouppbsGrid)
        Return LayoutGrouppbsGrid
    End Function
    ''' <summary>
    ''' Same as AddNewGridLayoutItem but hosts a tree list, named with the "lcit" prefix.
    ''' </summary>
    Private Function AddNewTreeLayoutItem(info As TableRangeInfo) As LayoutControlItem
        Dim LayoutGrouppbsGrid = New LayoutControlItem()

        LayoutGrouppbsGrid.Name = String.Format("lcit{0}", info.ToString)
        LayoutGrouppbsGrid.CustomizationFormText = info.Name
        LayoutGrouppbsGrid.TextVisible = False

        LayoutGrouppbsGrid.Text = SatResourceProxy.ResStr(LayoutGrouppbsGrid.CustomizationFormText)

        Dim ctrl = velvatixTreeList.CreateTree(info)

        LayoutGrouppbsGrid.Control = ctrl
        FLC.AddItem(LayoutGrouppbsGrid)
        Return LayoutGrouppbsGrid
    End Function
End Class

End Namespace
