' Provides a button editor whose value is picked from a list or a date picker, opened by its
' button or by F5, or whose Plus button sends a "Create" command to the enclosing UCBase.
' BuildLayoutControl builds the editor from a lookup descriptor and wraps it in a layout item.
' OnCreateControl reads _lookupCode, _Items, _newURL and _IconName to choose the buttons and icon,
' so these fields must be set before the control is created. LookupForValue tries _Items first,
' then a date picker, then a list built from the lookup code. Errors are passed to the parent
' UCBase, and settings round-trip through XML.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports System.Xml.Linq
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports velvatix.Helper
Imports velvatix.UI.Extensions

Namespace Controls

Public Class velvatixLookupEdit
    Inherits DevExpress.XtraEditors.ButtonEdit
    Implements IpbsControl

    ''' <summary>
    ''' When non-empty, adds a Plus button, is given to the selectors, and is the URL of the
    ''' "Create" command.
    ''' </summary>
    Friend _newURL As String = String.Empty
    Private _lookupCode As String = String.Empty
    ''' <summary>
    ''' When set, LookupForValue uses it in place of the lookup code, and OnCreateControl adds a
    ''' button even if the lookup code is empty.
    ''' </summary>
    Friend _Items As Object = Nothing
    ''' <summary>
    ''' Chooses MultiValueSelector over ValueSelector, and turns off the date-picker branch for
    ''' calendar/date codes.
    ''' </summary>
    Friend _IsMultiValues As Boolean = False
    ''' <summary>
    ''' Image shown on the layout item that holds this editor, when its parent is a LayoutControl.
    ''' </summary>
    Friend _IconName As String = String.Empty
    ''' <summary>
    ''' The lookup code associated with the control
    ''' </summary>
    ''' <value>The lookup code.</value>
    Public Property LookupCode() As String
        Get
            Return _lookupCode
        End Get
        Set(ByVal value As String)
            ' Nz stores a Nothing value as an empty string.
            _lookupCode = Helper.StrUtilities.Nz(value, String.Empty)
        End Set
    End Property
    ''' <summary>
    ''' Set only by the constructors, and read by GetIdValue.
    ''' </summary>
    Private _ctrId As String = String.Empty
#Region "Implement Control's specific Interfaces"
    Public Function GetIdValue() As String Implements [IpbsControl].GetIdValue
        ' For id "C1" this returns "velvatixLookup_C1".
        Return "velvatixLookup_" & _ctrId
    End Function

#End Region

    ''' <summary>
    ''' Creates instance and assign control's id
    ''' </summary>
    Sub New()
        MyBase.New()
        ' Without a given id, a new GUID gives each instance its own id.
        _ctrId = Guid.NewGuid.ToString()
    End Sub

    Sub New(ByVal ctrId As String)
        MyBase.New()
        _ctrId = ctrId
    End Sub

    ''' <summary>
    ''' Creates a layoutcontrolitem to hold this lookup edit
    ''' </summary>
    ''' <param name="pLookupInfo">information specifies how to setup the control's values</param>
    Public Shared Function BuildLayoutControl(ByVal pLookupInfo As BO.LookupEditInfo) As DevExpress.XtraLayout.LayoutControlItem
        ' For Id "C1" and Description "Customer", the item is named "ItemForLED_C1" and its
        ' caption reads "Customer (C1)".
        Dim lci As New DevExpress.XtraLayout.LayoutControlItem
        lci.Name = "ItemForLED_" & pLookupInfo.Id
        lci.CustomizationFormText = pLookupInfo.Description

        lci.Text = String.Format("{0} ({1})", pLookupInfo.Description, pLookupInfo.Id)
        Dim ctr As New velvatixLookupEdit(pLookupInfo.Id)
        ' The fields are written directly, so OnCreateControl sees them when the control is first
        ' shown.
        ctr._lookupCode = pLookupInfo.LookupCode
        ctr._IsMultiValues = pLookupInfo.IsMultivalue
        ' Tag keeps the whole descriptor.
        ctr.Tag = pLookupInfo
        ctr.EditValue = pLookupInfo.PresetValue
        lci.Control = ctr

        Return lci
    End Function

    ''' <summary>
    ''' Builds the button set from the fields above. In design mode it exits before the base call,
    ''' so no buttons change there.
    ''' </summary>
    Protected Overrides Sub OnCreateControl()
        'Add a DropButton if the LookupCode is existed
        If Me.DesignMode Then Exit Sub

        MyBase.OnCreateControl()

        ' With no code and no items, no lookup button is added, so F5 stays inactive unless the
        ' Plus button is added below.
        If String.IsNullOrEmpty(_lookupCode) AndAlso _Items Is Nothing Then
            Me.Properties.Buttons.Clear()
        Else
            Me.Properties.Buttons.Clear()
            ' Picks the glyph from the code. "StartDate" or "Period" gets the calendar image,
            ' "WorkTime" the hour image, and "Customer" the combo arrow. Only the exact codes
            ' "calendar" and "date" open the date picker; "Period" and "Month" still open a list.
            If _lookupCode.MatchesRegExp("Date|Calendar|Period|Month", True) Then
                Me.Properties.Buttons.Add(New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph) With {.Image = BO.ResourceProxy.GetImg("miniCalendar", Nothing), .ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter})
            ElseIf _lookupCode.MatchesRegExp("Time", True) Then
                Me.Properties.Buttons.Add(New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Glyph) With {.Image = BO.ResourceProxy.GetImg("miniHour", Nothing), .ImageLocation = DevExpress.XtraEditors.ImageLocation.MiddleCenter})
            Else
                Me.Properties.Buttons.Add(New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo))
            End If
        End If
        'Add a button to create new for this object
        If Not String.IsNullOrEmpty(_newURL) Then Me.Properties.Buttons.Add(New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Plus))

        If Not String.IsNullOrEmpty(_IconName) Then
            ' The icon is applied only when the direct parent is a LayoutControl that has an item
            ' for this editor.
            Dim lyC As DevExpress.XtraLayout.LayoutControl = TryCast(Me.Parent, DevExpress.XtraLayout.LayoutControl)
            If lyC IsNot Nothing Then
                Dim item As DevExpress.XtraLayout.LayoutControlItem = lyC.GetItemByControl(Me)
                If item IsNot Nothing Then
                    item.Image = BO.ResourceProxy.GetImg(_IconName, Nothing)
                    item.ImageAlignment = System.Drawing.ContentAlignment.MiddleLeft
                    item.ImageToTextDistance = 10
                End If
            End If
        End If

    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' F5 opens the lookup only when at least one button is visible. Enter moves focus to the
        ' next control inside the parent UCBase. The base handler runs in both cases.
        If e.KeyCode = System.Windows.Forms.Keys.F5 AndAlso Me.Properties.Buttons.VisibleCount > 0 Then
            Me.LookupForValue()
        ElseIf e.KeyCode = Keys.Enter Then
            Dim ucParent As UCBase = Extensions.FormControlExtrension.GetParent(Of UCBase)(Me)
            If ucParent IsNot Nothing Then
                ucParent.SelectNextControl(Me, True, True, True, True)
            End If
        End If
        MyBase.OnKeyDown(e)
    End Sub

    ''' <summary>
    ''' Process value for this control
    ''' </summary>
    Private Sub LookupForValue()
        ' The branch order sets priority: items, then date picker, then a list from the lookup
        ' code. A blank code with no items does nothing.
        Try
            If _Items IsNot Nothing Then
                'Process for finding value
                Dim val As String = String.Empty
                If _IsMultiValues Then
                    val = MultiValueSelector.SelectValues(_Items, String.Format(Helper.SatResourceProxy.ResStr("Select from the list {0}"), Helper.SatResourceProxy.ResStr(_lookupCode)), Me.Text.TrimEnd, Nothing, _newURL)
                Else
                    val = ValueSelector.SelectValue(_Items, String.Format(Helper.SatResourceProxy.ResStr("Select from the list {0}"), Helper.SatResourceProxy.ResStr(_lookupCode)), Me.Text.TrimEnd, Nothing, _newURL)
                End If
                ' An empty result leaves the text as it was. The text is written only when it
                ' differs from the current text.
                If Not String.IsNullOrEmpty(val) Then
                    If Me.Text <> val Then
                        Me.Text = val
                    End If
                End If
            ElseIf Not _IsMultiValues AndAlso _lookupCode.MatchesRegExp("^calendar$|^date$", True) Then
                ' The calendar button asks for a date.
                Dim val = DateSelector.SelectValue(Me.Text.TrimEnd)
                If Not String.IsNullOrEmpty(val) Then Me.Text = val
            ElseIf Not String.IsNullOrWhiteSpace(_lookupCode) Then
                Dim val As String = String.Empty
                ' The lookup code names the list to pick from (an info list, or a lookup category).
                Dim lookupList = BO.LinkSources.BuilInfoListFromURL(_lookupCode)
                If _IsMultiValues Then
                    val = MultiValueSelector.SelectValues(lookupList, String.Format(Helper.SatResourceProxy.ResStr("Select from the list {0}"), Helper.SatResourceProxy.ResStr(_lookupCode)), Me.Text.TrimEnd, Nothing, _newURL)
                Else
                    val = ValueSelector.SelectValue(lookupList, String.Format(Helper.SatResourceProxy.ResStr("Select from the list {0}"), Helper.SatResourceProxy.ResStr(_lookupCode)), Me.Text.TrimEnd, Nothing, _newURL)
                End If

                If Not String.IsNullOrEmpty(val) Then
                    If Me.Text <> val Then
                        Me.Text = val
                    End If
                End If
            End If
        Catch ex As Exception
            ' The exception is reported through the parent UCBase. With no such parent it is
            ' dropped.
            Dim ucSender As UCBase = Extensions.FormControlExtrension.GetParent(Of UCBase)(Me)
            If ucSender IsNot Nothing Then
                ucSender.SendMsg(ex)
            End If
        End Try

    End Sub

    Protected Overrides Sub OnClickButton(ByVal buttonInfo As EditorButtonObjectInfoArgs)
        ' Only the Plus button sends the "Create" action with _newURL to the parent UCBase. Every
        ' other button opens the lookup.
        If buttonInfo.Button.Kind = DevExpress.XtraEditors.Controls.ButtonPredefines.Plus Then
            Dim pCmdArgs As New Helper.velvatixCmdArgs(_newURL)
            Dim relData As New Dictionary(Of String, String)
            relData.Add("action", "Create")
            pCmdArgs._RelatedData = relData

            Dim ucSender As UCBase = Extensions.FormControlExtrension.GetParent(Of UCBase)(Me)
            If ucSender IsNot Nothing Then
                ucSender.RunURLCommand(pCmdArgs)
            End If
        Else
            LookupForValue()
        End If
    End Sub
    Private Sub NewDialogClosing(ByVal Sender As Object, ByVal e As FormClosingEventArgs)

    End Sub
#Region "IPBSControl implement"
    Public Sub Translate() Implements [IpbsControl].Translate
    End Sub

    Public Function SaveSettings() As System.Xml.Linq.XElement Implements [IpbsControl].SaveSettings

        ' The root element records the control's Name and its runtime type. Child elements are
        ' added or replaced by SetElementValue.
        Dim pXML As XElement = New XElement("velvatixControl", New XAttribute("id", Me.Name), _
                                            New XAttribute("type", Me.GetType), "")

        With pXML
            .SetElementValue("MaxLength", Me.Properties.MaxLength)
            Dim mt As DevExpress.XtraEditors.Mask.MaskProperties = Me.Properties.Mask
            If mt IsNot Nothing Then
                .SetElementValue("Mask", mt.SaveMaskToString())
            End If

            Dim tt As DevExpress.Utils.SuperToolTip = Me.SuperTip
            If tt IsNot Nothing Then
                .SetElementValue("SuperTip", tt.SaveToolTipToString())
            End If
        End With
        Return pXML
    End Function

    Public Sub RestoreSettings(settingXML As System.Xml.Linq.XElement) Implements [IpbsControl].RestoreSettings
        ' A missing or zero MaxLength gives 0, which leaves the current limit unchanged.
        Dim intMaxLen As Integer = Helper.spcExtensions.ToInteger(Helper.StrUtilities.Nz(settingXML.Descendants("MaxLength").Value, 0))
        If intMaxLen > 0 Then
            Me.Properties.MaxLength = intMaxLen
        End If
        ' The mask is always reassigned, even from an empty string when no Mask element exists.
        Me.Properties.Mask.Assign(Helper.StrUtilities.Nz(settingXML.Descendants("Mask").Value, String.Empty).RestoreMaskFromString)

        Dim tstr As String = Helper.StrUtilities.Nz(settingXML.Descendants("SuperTip").Value, String.Empty)
        ' The tooltip is replaced only when a tooltip can be rebuilt from the stored string.
        Dim tt As DevExpress.Utils.SuperToolTip = tstr.RestoreToolTipFromString
        If tt IsNot Nothing Then
            Me.SuperTip = tt
        End If
        ' Each restore turns on moving to the next control with Enter.
        Me.EnterMoveNextControl = True
    End Sub

    ''' <summary>
    ''' The editor is itself the core control.
    ''' </summary>
    Public Function GetCoreControl() As Object Implements [IpbsControl].GetCoreControl
        Return Me
    End Function

    Public Sub SaveState() Implements [IpbsControl].SaveState

    End Sub

    Public Sub LoadState() Implements [IpbsControl].LoadState

    End Sub

#End Region

End Class
End Namespace
