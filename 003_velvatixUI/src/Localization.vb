' Turns control and grid column names into display captions using the user vocabulary and
' satellite resources, and loads icons from the DevExpress image cache. Each grid view's columns
' are walked in turn. In debug mode a column shows its raw field name. Otherwise the field name
' loses its control-type prefix and is looked up as Part.Key, then as the bare key, then as a
' resource string. Keys shaped like analysis codes are left untranslated.
Option Explicit On
Imports System.Text.RegularExpressions
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Card
Imports DevExpress.XtraGrid.Views.Grid
Imports velvatix.Helper
Imports velvatix.Helper.Context

''' <summary>
''' Localization utility, replace the default DX Localization 
''' </summary>
''' <remarks></remarks>
Public Module Localization

    ''' <summary>
    ''' Regex.Replace strips every match, so btnSave becomes Save and mnuFile becomes File, because
    ''' mnu is tried before mn. Label12 becomes an empty key. KryptonLabel has no anchor and is
    ''' removed wherever it occurs.
    ''' </summary>
    Private Const PrefixPattern = "^bts|^btn|^lb|^txt|^lnk|^mnu|^mn|^rad|^tab|^mod|^cmd_|^act_|Label[0-9]*$|KryptonLabel[0-9]*"

#Region "Private Functions"

    Private Function RemovePrefix(ByVal name As String) As String

        Return Regex.Replace(name, PrefixPattern, String.Empty)

    End Function

    ''' <summary>
    ''' Lookup order: with partName Orders and key Date, Orders.Date is tried first, then Date
    ''' alone. If neither is found, the key goes through the pattern check below.
    ''' </summary>
    Private Function LocalizeWithPartName(ByVal thekey As String, Optional ByVal partName As String = "") As String
        Dim str As String = thekey

        If Not String.IsNullOrEmpty(partName) Then
            'very first form UserVocabulary get the match
            str = String.Format("{0}.{1}", partName, thekey)
        End If
        If SatResourceProxy.UserVocabulary.ContainsKey(str) Then
            Return SatResourceProxy.UserVocabulary(str)
        Else
            If SatResourceProxy.UserVocabulary.ContainsKey(thekey) Then
                Return SatResourceProxy.UserVocabulary(thekey)
            Else
                'se non c'è andiamo per regular expression.. se matchiamo qualcosa
                'ANALISI (ES1N e DRR con valori interi esempio 07 non saranno per ora
                'tradotti)
                Dim matchGlyph As String = Regex.Match(thekey, "(?<=ANAL_)[A-Z][0-9]$|(?<=ANAL)[A-Z][0-9]$|(?<=Anal)[A-Z][0-9]$|(?<=[\\\/])[A-Z][0-9](?=[\\\/]+)|(?<=[\\\/])[A-Z][0-9]$|^Nc.+[0-9]$|^NC.+[0-9]$|(?<=AnalDesc)[A-Z][0-9]$").ToString()

                ' Keys matching the pattern, such as ANAL_B3, a letter and digit between slashes,
                ' or NC12, come back unchanged. All other keys go to the resource lookup.
                If String.IsNullOrEmpty(matchGlyph) Then
                    Return SatResourceProxy.ResStr(thekey)
                Else
                    Return thekey
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' A missing grid is ignored. Only GridView and CardView views are captioned, and any other
    ''' view type keeps its captions.
    ''' </summary>
    Private Sub Localize(ByRef pGridControl As GridControl, ByVal PartName As String)

        If pGridControl Is Nothing Then
            Return
        End If

        Dim v As BaseView

        For Each v In pGridControl.Views

            If TypeOf v Is GridView Then
                LocalizeGridView(CType(v, GridView), PartName)
            ElseIf TypeOf v Is CardView Then
                LocalizeCardView(CType(v, CardView), PartName)
            End If

        Next

    End Sub

    Private Sub LocalizeGridView(ByRef pGridView As GridView, ByVal PartName As String)

        Dim column As GridColumn
        Dim key, shortKey As String
        key = String.Empty
        shortKey = String.Empty

        For Each column In pGridView.Columns

            ' Debug mode skips translation entirely and shows the unstripped field name.
            If velvatixContext.DebugMode Then

                column.Caption = column.FieldName
                Continue For

            End If

            key = RemovePrefix(column.FieldName)

            column.Caption = LocalizeWithPartName(key, PartName)

        Next

    End Sub

    ''' <summary>
    ''' Applies the same per-column rule as LocalizeGridView, here to card view columns.
    ''' </summary>
    Private Sub LocalizeCardView(ByRef pCardView As CardView, ByVal PartName As String)

        Dim column As GridColumn
        Dim key, shortKey As String

        key = String.Empty
        shortKey = String.Empty

        For Each column In pCardView.Columns

            If velvatixContext.DebugMode Then

                column.Caption = column.FieldName
                Continue For

            End If

            key = RemovePrefix(column.FieldName)

            column.Caption = LocalizeWithPartName(key, PartName)

        Next

    End Sub


#End Region

#Region "Methods"

    Public Sub LocalizeUI(ByRef ctr As Control, Optional ByVal PartName As String = "")

    End Sub

    ''' <summary>
    ''' Collects grids depth-first from a control tree. A GridControl is added whole, and its own
    ''' child controls are not searched.
    ''' </summary>
    Private Function GetLocalizeableList(ByVal pRoot As Control) As List(Of Object)

        Dim al As New List(Of Object)

        If TypeOf pRoot Is GridControl Then

            'root control is a gridControl
            al.Add(pRoot)

        Else

            If Not (pRoot.Controls Is Nothing) Then

                For Each ctr As Object In pRoot.Controls

                    al.AddRange(GetLocalizeableList(ctr))

                Next

            End If

        End If

        Return al

    End Function

    ''' <summary>
    ''' With no As clause the result is typed Object. For example, (Actions/Cancel, 32) asks the
    ''' cache for images/actions/cancel_32x32.png, since the name is lowercased and the size fills
    ''' both dimensions.
    ''' </summary>
    Public Function ResImg_DX(ByVal ImageName As String, ByVal sise As Integer)

        Return DevExpress.Images.ImageResourceCache.Default.GetImage(String.Format("images/{0}_{1}x{1}.png", ImageName.ToLower(), sise))

    End Function

    ''' <summary>
    ''' Uses the same path rule as ResImg_DX, but looks in the grayscaleimages folder.
    ''' </summary>
    Public Function ResImg_DX_Gray(ByVal ImageName As String, ByVal sise As Integer)

        Return DevExpress.Images.ImageResourceCache.Default.GetImage(String.Format("grayscaleimages/{0}_{1}x{1}.png", ImageName.ToLower(), sise))

    End Function

#End Region

End Module
