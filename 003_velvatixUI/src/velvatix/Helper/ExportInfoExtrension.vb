Imports velvatix.UI
Imports System.Runtime.CompilerServices
Imports DevExpress.Export.Xl
Imports DevExpress.XtraSpreadsheet
Imports System.IO
Imports DevExpress.XtraPrinting

Namespace Global.velvatix.Helper
''' <summary>
''' Both Merge overloads rebuild page content with AjaxBrickBuilder from a PrintInfo entry. The
''' first appends pages loaded from a file to self, and the second rewrites the pages of another
''' PrintingSystem.
''' </summary>
Public Module ExportInfoExtrension
    <Extension()>
    Public Function Merge(ByVal self As PrintingSystem, ByVal filename As String, Optional ByVal PrintInfoList As List(Of PrintInfo) = Nothing) As PrintingSystem
        ' Loaded pages live in this separate PrintingSystem, and the link wraps it so that the
        ' builder can write into link.Component.
        Dim extractedPs As PrintingSystem = New PrintingSystem
        Dim link = New PrintableComponentLink(extractedPs)

        ' Path.GetExtension keeps the case of the name, so ".PDF" or any other extension matches
        ' neither branch and nothing is loaded.
        Select Case Path.GetExtension(filename)
            Case ".pdf"
                ' The Using block closes the stream once LoadDocument has read it.
                Using fsr1 As New FileStream(filename, FileMode.Open, FileAccess.Read)
                    extractedPs.LoadDocument(fsr1)
                End Using
            Case ".prnx"
                extractedPs.LoadDocument(filename)
        End Select

        ' Each call rebuilds one page, taking its image from the loaded page that info.Pageindex
        ' points to.
        Dim addPage As Action(Of PrintInfo) = Sub(info As PrintInfo)
                                                  ' Pageindex is 1-based, so index 1 reads Pages(0).
                                                  Dim builder As New AjaxBrickBuilder(extractedPs.Pages(info.Pageindex - 1).ImageBytes)
                                                  ' Boxed entries keep the builder's own ratio.
                                                  If (Not info.IsBoxed) Then builder.Ratio = info.Ratio
                                                  builder.TotalPage = info.TotalPage
                                                  builder.SubTitle = info.SubTitle

                                                  builder.FirstPage = info.PageFrom
                                                  builder.LastPage = info.PageTo
                                                  builder.PageTitle = info.PageTitle
                                                  ' The rebuilt brick goes into link.Component, so
                                                  ' PrepareComponent must run before each call.
                                                  builder.UpdateBrick(link.Component)


                                              End Sub


        ' Begin and the End below bracket both loops, so every page is appended within a single
        ' Begin/End pair.
        extractedPs.Begin()
        ''Begin of the main loop.
        If (PrintInfoList Is Nothing) Then
            ' With no list, one PrintInfo is made per loaded page, numbered from 1. For example, 3
            ' pages give PrintInfo(1) to PrintInfo(3).
            For info = 1 To extractedPs.Pages.Count
                link.PrepareComponent(extractedPs)
                addPage(New PrintInfo(info))
                ' Each pass appends the current first page of extractedPs to self, so self gains
                ' exactly one page per pass.
                self.AddPSPage(extractedPs.Pages(0))
            Next
        Else
            ' Pages are appended in list order, one per entry. For example, entries with Pageindex
            ' 2, 2 and 1 append three pages.
            For Each info In PrintInfoList
                link.PrepareComponent(extractedPs)
                addPage(info)
                self.AddPSPage(extractedPs.Pages(0))
            Next
        End If

        extractedPs.End()

        ' Returning self lets calls be chained.
        Return self

    End Function

    <Extension()>
    Public Function Merge(ByVal self As PrintingSystem, ByVal reportptr As PrintingSystem, Optional ByVal PrintInfoList As List(Of PrintInfo) = Nothing) As PrintingSystem
        ' This overload changes the pages of reportptr in place. self is returned as it is.
        Dim addPage As Action(Of Page, PrintInfo) = Sub(pg As Page, info As PrintInfo)
                                                        Dim builder As New AjaxBrickBuilder(pg.ImageBytes)
                                                        If (Not info.IsBoxed) Then builder.Ratio = info.Ratio
                                                        builder.TotalPage = info.TotalPage
                                                        builder.SubTitle = info.SubTitle

                                                        builder.FirstPage = info.PageFrom
                                                        builder.LastPage = info.PageTo
                                                        builder.PageTitle = info.PageTitle
                                                        builder.UpdateBrick(pg)


                                                    End Sub
        ' Each page is updated once with its own entry. With no list the n-th page uses
        ' PrintInfo(n); otherwise it uses the list item whose Pageindex is n.
        Dim pageNo As Integer = 0
        ' pageNo is shared across calls of this handler. Because it is raised before use, the
        ' first page gets 1, matching the 1-based Pageindex.
        Dim pghandler As Action(Of Pages, Page, Integer) = Sub(pgs As Pages, pg As Page, total As Integer)
                                                               pageNo += 1
                                                               If (PrintInfoList Is Nothing) Then
                                                                   addPage(pg, New PrintInfo(pageNo))
                                                               Else
                                                                   ' If several entries share a Pageindex, only the
                                                                   ' first one is used. A page with no matching entry
                                                                   ' is left unchanged. For example, a list holding
                                                                   ' only Pageindex 3 updates just the third page.
                                                                   Dim info = PrintInfoList.FirstOrDefault(Function(x) x.Pageindex = pageNo)
                                                                   If info IsNot Nothing Then addPage(pg, info)
                                                               End If
                                                           End Sub

        ' The page number comes only from how many times pghandler is called, so pages are
        ' numbered in the order ProcessPages visits them.
        reportptr.ProcessPages(pghandler)
        ' The result is self, even though only reportptr was changed.
        Return self
    End Function

End Module
End Namespace
