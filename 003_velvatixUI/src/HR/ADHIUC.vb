' Imports employee advances into a review grid and posts them. Data comes from an Excel file or,
' when the command arguments carry a MasterDetailSet, from its master and detail tables, which
' puts the part in form-data mode. The typed list property wraps the base class's shared list
' field, so whatever an import returns is what the base screen shows and posts. Posting yields
' advance numbers that drive a link alert, and a ShowMarked command previews the rows that failed
' validation.
Imports System.ComponentModel
Imports DevExpress.XtraLayout
Imports DevExpress.XtraTab
Imports velvatix.Helper
Imports velvatix.BO
Imports System.Windows.Forms
Imports velvatix.App
Imports velvatix.UI.Extensions
Imports velvatix.BO.HR

Namespace HR
Public Class ADHIUC
    Inherits velvatix.UI.TransImportUC

    Sub New(ByVal args As velvatixCmdArgs)
        ' This call is required by the designer.
        MyBase.New
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _args = args
        ' An empty argument object stands in for Nothing, so the BO check below can read it.
        If _args Is Nothing Then
            _args = New velvatixCmdArgs
        End If
        ' Security is checked against the advance type name with ".Import" appended, which is a
        ' separate key from the plain type name.
        Me.SecurityKey = GetType(velvatix.BO.HR.ADH).ToString & ".Import"
        If Not _args Is Nothing AndAlso Not _args.BO Is Nothing Then
            ' Only a MasterDetailSet enables form-data posting; any other BO leaves the part
            ' reading from a file.
            If TypeOf (_args.BO) Is MasterDetailSet Then
                _dataset = _args.BO
                Me._workingMode = PostingMode.FormData
            End If
        End If
        ' An empty list stays bound until an import fills it.
        _ADHList = New velvatix.BO.HR.ADHList()
        ' the before-posting commands of the advances run on Post
        _commandContext = GetType(velvatix.BO.HR.ADH).ToClassSchemaName()
    End Sub

    ''' <summary>
    ''' Typed view over the base class's list field; assigning it replaces what the base screen
    ''' binds and posts.
    ''' </summary>
    Public Property _ADHList() As ADHList
        Get
            Return CType(_list, velvatix.BO.HR.ADHList)
        End Get
        Set(ByVal value As ADHList)
            _list = value
        End Set
    End Property

    Public Overrides Function GetIdValue() As Object
        Return "ADHIUI"
    End Function

    Public Overrides ReadOnly Property PartTitle() As String
        Get
            If String.IsNullOrEmpty(_customTitle) Then
                Return SatResourceProxy.ResStr("Employee's Advance Import")
            Else
                Return SatResourceProxy.ResStr("Employee's Advance Import") & "-" & SatResourceProxy.ResStr(_customTitle)
            End If
        End Get
    End Property

    Public Overrides Function isPermited() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' ShowMarked is handled here and every other command goes to the base routing. The cursor
    ''' returns to the arrow after either path completes or fails, except when the list is Nothing
    ''' and the early return skips the reset.
    ''' </summary>
    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd
                Case "ShowMarked"
                    If _ADHList Is Nothing Then
                        Return
                    End If
                    ' Keeps only the rows whose validation failed and shows them in a modal
                    ' preview that uses this screen's layout code.
                    Dim lst = (From line In _ADHList Where line.IsValid = False).ToList()
                    Using frm As PreviewDataTable = _
                        New PreviewDataTable(CType(lst, Object), GetLayoutCode, "")
                        frm.ShowDialog()
                    End Using
                Case Else
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            ' Validation exceptions are logged and shown in a message box; every other exception
            ' is passed to the part's message channel.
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
            ' The Excel import takes only the file name; no mode argument is passed on either
            ' path.
            Return ADH.ImportFromExcelFile(_IFileName)
        End If
        Return Nothing
    End Function

    Protected Overrides Function ReadMasterDetails() As Object
        If Not Me._dataset Is Nothing Then
            ' The master and detail tables are passed separately rather than as the whole set, so
            ' both must be present on the dataset.
            Return ADH.ImportFromDataTable(Me._dataset._master, Me._dataset._detail)
        End If
        Return Nothing
    End Function

    Protected Overrides Sub DoPosting()
        ' PostRevision returns the advance numbers it posted, and the count of those numbers
        ' selects the alert below.
        Dim refs = Me._ADHList.PostRevision(False)
        CreatePostingAlert(Me, refs)
    End Sub

    ''' <summary>
    ''' Picks the alert by how many advance numbers were posted: several give one link that lists
    ''' them all after a "&lt;&lt;" prefix, one gives a link to that advance, and none gives no
    ''' alert. Both links also carry a window parameter of 2. refs must not be Nothing, because
    ''' Count is read first.
    ''' </summary>
    Public Shared Sub CreatePostingAlert(ByVal part As UCBase, ByVal refs As List(Of String))
        If refs.Count > 1 Then

            Dim queryNos As String = refs.ConvertToParameter("", ",", "")
            queryNos = "<<" & queryNos

            Dim link As String = String.Format("phoebus://ADHQ?ADV_NO={0}&window=2", queryNos)
            Dim cmdArg = velvatixCmdArgs.LinkToData(link, SatResourceProxy.ResStr("Advance posted"), "ADH# {0}", refs.ConvertToParameter("", ",", ""))
            part.Alert(cmdArg)
            Return
        ElseIf refs.Count = 1 Then

            Dim link As String = String.Format("phoebus://ADH?ADV_NO={0}&window=2", refs(0))
            Dim cmdArg = velvatixCmdArgs.LinkToData(link, SatResourceProxy.ResStr("Advance posted"), "ADH# {0}", refs(0))
            part.Alert(cmdArg)
            Return
        End If

    End Sub

    Protected Overrides Function GetDocLinkRefs() As List(Of String)
        If Not Me._ADHList Is Nothing AndAlso Me._ADHList.Count > 0 Then
            ' Duplicates are kept, so two imported lines with the same AdvNo produce two identical
            ' "ADH#" references.
            Return (From itm In Me._ADHList Select String.Format("ADH#{0}", itm.AdvNo)).ToList
        Else
            Return New List(Of String)
        End If
    End Function

    Protected Overrides Sub DecorateWithPredefinedColumns()
        GridView1.DecorateMeWithLayout(GridExCol_Master)
    End Sub

    Protected Overrides ReadOnly Property GetLayoutCode() As String
        Get
            ' A custom title, when set, replaces the default layout code, so each titled variant
            ' keeps its own layout.
            Return If(String.IsNullOrEmpty(_customTitle), "PRHImport", _customTitle)
        End Get
    End Property

    Public Function GridExCol_Master() As GridExCol()
        ' Master grid columns in display order; only AdvNo carries the Max aggregate.
        Return New GridExCol() {New GridExCol("AdvNo", "", "", AggregateFunction.Max, False),
                               New GridExCol("AdvDate", False),
                               New GridExCol("Period", False),
                               New GridExCol("EmplCode", False),
                               New GridExCol("ReceivedBy", False),
                               New GridExCol("Purpose", False),
                               New GridExCol("ApprovedBy", False),
                               New GridExCol("ApprovedDate", False),
                               New GridExCol("SubmitBy", False),
                               New GridExCol("SubmitDate", False),
                               New GridExCol("VerifiedBy", False),
                               New GridExCol("VerifiedDate", False),
                               New GridExCol("TxnAmount", False),
                               New GridExCol("Value1", False),
                               New GridExCol("Value2", False),
                               New GridExCol("Value3", False),
                               New GridExCol("Value4", False),
                               New GridExCol("Value5", False),
                               New GridExCol("ExtDesc1", False),
                               New GridExCol("ExtDesc2", False),
                               New GridExCol("ExtDesc3", False)
                               }
    End Function

    ''' <summary>
    ''' Column set for advance detail lines; the NcAd0 to NcAd9 columns are created hidden, and
    ''' Notes stays visible.
    ''' </summary>
    Function GridExCol_Detail() As GridExCol()
        Return New GridExCol() {New GridExCol("LineNo", False),
                               New GridExCol("AdvNo", False),
                               New GridExCol("ExpDate", False),
                               New GridExCol("ExpDoc", False),
                               New GridExCol("PurposeOfExp", False),
                               New GridExCol("TxnAmount", False),
                                New GridExCol("ConvCode", False),
                                New GridExCol("Amount", False),
                                New GridExCol("MemoAmt", False),
                                New GridExCol("BudgetCode", False),
                               New GridExCol("DrAccnt", False),
                               New GridExCol("CrAccnt", False),
                               New GridExCol("NcAd0", False) With {.Hide = True},
                               New GridExCol("NcAd1", False) With {.Hide = True},
                               New GridExCol("NcAd2", True) With {.Hide = True},
                               New GridExCol("NcAd3", True) With {.Hide = True},
                               New GridExCol("NcAd4", True) With {.Hide = True},
                               New GridExCol("NcAd5", True) With {.Hide = True},
                               New GridExCol("NcAd6", True) With {.Hide = True},
                               New GridExCol("NcAd7", True) With {.Hide = True},
                               New GridExCol("NcAd8", True) With {.Hide = True},
                               New GridExCol("NcAd9", True) With {.Hide = True},
                               New GridExCol("Notes", True)
                               }
    End Function


    End Class
End Namespace
