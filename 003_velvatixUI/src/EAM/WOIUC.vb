' Imports work orders into a review grid and posts them. Rows come either from an Excel file
' chosen on the base import screen or from a MasterDetailSet passed in through the command
' arguments, which switches the part to form-data mode. Both paths call WO import methods and pass
' them the mode read from the arguments. The loaded list lives in the base class's shared list
' field, which a typed property exposes, and posting it returns the numbers used to raise a link
' alert.
Imports System.ComponentModel
Imports DevExpress.XtraLayout
Imports DevExpress.XtraTab
Imports velvatix.Helper
Imports velvatix.BO
Imports System.Windows.Forms
Imports velvatix.App
Imports velvatix.UI.Extensions
Imports velvatix.BO.EAM

Namespace EAM
Public Class WOIUC
    Inherits velvatix.UI.TransImportUC

    Sub New(ByVal args As velvatixCmdArgs)
        ' This call is required by the designer.
        MyBase.New
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _args = args
        ' A missing argument object is replaced by an empty one, so the mode and BO lookups below
        ' never run on Nothing.
        If _args Is Nothing Then
            _args = New velvatixCmdArgs
        End If
        Me.SecurityKey = GetType(velvatix.BO.EAM.WO).ToString
        ' The mode defaults to "I" when the arguments have no "mode" key, and it is passed
        ' unchanged to both import paths.
        _iuMode = _args.GetValueByKey("mode", "I")
        If Not _args Is Nothing AndAlso Not _args.BO Is Nothing Then
            ' Only a MasterDetailSet switches to form-data posting; any other business object is
            ' ignored and the part keeps its default mode.
            If TypeOf (_args.BO) Is MasterDetailSet Then
                _dataset = _args.BO
                Me._workingMode = PostingMode.FormData
            End If
        End If
        _WOList = New WOList()
        ' the before-posting commands of the work orders run on Post
        _commandContext = GetType(velvatix.BO.EAM.WO).ToClassSchemaName()
    End Sub


    Private _iuMode As String = "I"

    ''' <summary>
    ''' Typed view over the base class's list field; setting it replaces the list that the base
    ''' import logic binds and posts.
    ''' </summary>
    Public Property _WOList() As WOList
        Get
            Return CType(_list, velvatix.BO.EAM.WOList)
        End Get
        Set(ByVal value As WOList)
            _list = value
        End Set
    End Property

    Public Overrides Function GetIdValue() As Object
        Return "WOIUI"
    End Function

    Public Overrides ReadOnly Property PartTitle() As String
        Get
            If String.IsNullOrEmpty(_customTitle) Then
                Return SatResourceProxy.ResStr("Work-Order Import")
            Else
                Return SatResourceProxy.ResStr("Work-Order Import") & "-" & SatResourceProxy.ResStr(_customTitle)
            End If
        End Get
    End Property

    Public Overrides Function isPermited() As Boolean
        Return True
    End Function
    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd
                Case "ShowMarked"
                    ' Returning here leaves the method without reaching the cursor reset at its
                    ' end.
                    If _WOList Is Nothing Then
                        Return
                    End If
                    ' Collects only the rows whose validation failed and shows them in a modal
                    ' preview that uses this screen's layout code.
                    Dim lst = (From line In _WOList Where line.IsValid = False).ToList()
                    Using frm As PreviewDataTable = _
                        New PreviewDataTable(CType(lst, Object), GetLayoutCode, "")
                        frm.ShowDialog()
                    End Using
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            ' Validation failures are logged and shown in a message box; every other error goes to
            ' the part's message channel instead.
            If TypeOf (ex) Is Csla.Validation.ValidationException Then
                TextLogger.Log(ex)
                MsgBox.ShowError(ex)
            Else
                SendMsg(ex)
            End If
        End Try
        Me.Cursor = Cursors.Arrow
    End Sub

    Protected Overrides Function ReadExcelFile() As Object
        If Not String.IsNullOrEmpty(_IFileName) Then
            Return WO.ImportFromExcelFile(_IFileName, Me._iuMode)
        End If
        Return Nothing
    End Function

    Protected Overrides Function ReadMasterDetails() As Object
        If Not Me._dataset Is Nothing Then
            Return WO.ImportFromDataTable(Me._dataset, Me._iuMode)
        End If
        Return Nothing
    End Function

    Protected Overrides Sub DoPosting()
        ' PostRevision returns the reference numbers of the posted orders, and how many there are
        ' decides which alert appears, if any.
        Dim refs = Me._WOList.PostRevision(False)
        CreatePostingAlert(Me, refs)
    End Sub

    ''' <summary>
    ''' Chooses the alert by count: two or more references give one link that lists them all after a
    ''' "&lt;&lt;" prefix, exactly one gives a link to that single order, and zero gives no alert.
    ''' refs must not be Nothing, because Count is read first.
    ''' </summary>
    Public Shared Sub CreatePostingAlert(ByVal part As UCBase, ByVal refs As List(Of String))
        If refs.Count > 1 Then

            Dim queryNos As String = refs.ConvertToParameter("", ",", "")
            queryNos = "<<" & queryNos

            Dim link As String = String.Format("phoebus://WOR?ORDER_NO={0}", queryNos)
            Dim cmdArg = velvatixCmdArgs.LinkToData(link, SatResourceProxy.ResStr("Work order posted"), "WO# {0}", refs.ConvertToParameter("", ",", ""))
            part.Alert(cmdArg)
            Return
        ElseIf refs.Count = 1 Then

            Dim link As String = String.Format("phoebus://WORQ?ORDER_NO={0}", refs(0))
            Dim cmdArg = velvatixCmdArgs.LinkToData(link, SatResourceProxy.ResStr("Work order posted"), "WO# {0}", refs(0))
            part.Alert(cmdArg)
            Return
        End If

    End Sub

    Protected Overrides Function GetDocLinkRefs() As List(Of String)
        If Not Me._WOList Is Nothing AndAlso Me._WOList.Count > 0 Then
            ' Duplicates are removed, so lines that share a work-order number give one reference;
            ' for example, two rows with WoNum 12 yield a single "WO#12".
            Return (From itm In Me._WOList Select String.Format("WO#{0}", itm.WoNum)).Distinct.ToList
        Else
            Return New List(Of String)
        End If
    End Function

    Protected Overrides Sub DecorateWithPredefinedColumns()
        GridView1.DecorateMeWithLayout(GridExCol_Master)
    End Sub

    Protected Overrides ReadOnly Property GetLayoutCode() As String
        Get
            ' A custom title, when set, also serves as the layout code, so each titled variant
            ' keeps its own layout, including in the ShowMarked preview.
            Return If(String.IsNullOrEmpty(_customTitle), "WOImport", _customTitle)
        End Get
    End Property

    Public Function GridExCol_Master() As GridExCol()
        Return New GridExCol() {New GridExCol("WoNum", String.Empty, _
                                              "000;000;-", AggregateFunction.Max, False),
                               New GridExCol("Descriptn", False),
                               New GridExCol("Location", String.Empty, False),
                               New GridExCol("EquNo", False),
                               New GridExCol("Supervisor", True),
                               New GridExCol("WorkType", False),
                               New GridExCol("JobPlanNo", True),
                               New GridExCol("PmNum", False),
                               New GridExCol("CtrNo", False),
                               New GridExCol("WoNotes", False),
                               New GridExCol("TargetStartDate", False),
                               New GridExCol("TargComplDate", False),
                               New GridExCol("SchedStart", False),
                               New GridExCol("SchedFinish", False),
                               New GridExCol("ActStart", False),
                               New GridExCol("ActFinishTextBox", False)
                               }
    End Function

End Class
End Namespace
