''' <summary>How one page of a printed document is placed when documents are merged into one print (see the PrintingSystem
''' Merge extensions): the source page, its scale, and the titles and numbering printed with it.</summary>
Public Class PrintInfo
    ''' <summary>The page of the source document, counted from 1.</summary>
    Public Property Pageindex As Integer
    ''' <summary>True when the page keeps the layout builder's own ratio (boxed), False when Ratio applies.</summary>
    Public Property IsBoxed As Boolean
    ''' <summary>The scale the page is printed at (1 = full size).</summary>
    Public Property Ratio As Single = 1.0!
    Public Property TotalPage As Integer
    Public Property SubTitle As String = String.Empty
    Public Property PageTitle As String = String.Empty
    ''' <summary>The first and last page numbers this page stands for in the merged print.</summary>
    Public Property PageFrom As Integer
    Public Property PageTo As Integer

    Public Sub New()
    End Sub

    ''' <summary>The page pPageIndex (from 1) printed as it is, numbered as itself.</summary>
    Public Sub New(pPageIndex As Integer)
        Pageindex = pPageIndex
        PageFrom = pPageIndex
        PageTo = pPageIndex
    End Sub
End Class
