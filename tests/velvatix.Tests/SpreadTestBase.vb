Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports DevExpress.Spreadsheet
Imports velvatix.BO
Imports velvatix.Helper.Context
Imports velvatix.UI.Spread

<CollectionDefinition("store", DisableParallelization:=True)>
Public Class StoreCollection
End Class

''' <summary>A fresh data folder per test, a workbook with the program's functions registered (RegisterUDF), user ANNA.</summary>
<Collection("store")>
Public MustInherit Class SpreadTestBase
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "vtest_" & Guid.NewGuid().ToString("N"))
    Protected ReadOnly Book As New Workbook
    Private _row As Integer

    Protected Sub New()
        StoreSettings.DataFolder = Folder
        velvatixContext.CurrentUserCode = "ANNA"
        Thread.CurrentThread.CurrentCulture = CultureInfo.GetCultureInfo("en-US")
        RegisterUDF.RegisterFunction(Book)
    End Sub

    Protected ReadOnly Property Sheet As Worksheet
        Get
            Return Book.Worksheets(0)
        End Get
    End Property

    ''' <summary>Writes a data-store table: columns "A,B,C", then one "a|b|c" text per row.</summary>
    Protected Shared Sub Table(pName As String, pColumns As String, ParamArray pRows As String())
        Dim _t As New DataTable(pName)
        For Each _c In pColumns.Split(","c)
            _t.Columns.Add(_c)
        Next
        For Each _r In pRows
            _t.Rows.Add(_r.Split("|"c))
        Next
        DataStore.Save(_t)
    End Sub

    Protected Shared Sub Settings(ParamArray pPairs As String())
        Table("SETTING", "Code,Value", pPairs)
    End Sub

    ''' <summary>Holiday 2025-01-01 (Wednesday); Saturday 2025-01-04 made a working day; weekend Sat, Sun.</summary>
    Protected Shared Sub Calendar()
        Table("HOL", "HolDate,Descriptn", "2025-01-01|New Year")
        Table("CAL", "CalDate,DayType", "2025-01-04|W")
    End Sub

    ''' <summary>Types the formula in the next cell of column A, as a user would, and returns the cell.</summary>
    Protected Function Typed(pFormula As String) As Cell
        _row += 1
        Dim _cell = DirectCast(Sheet("A" & _row), Cell)
        _cell.Formula = pFormula
        Return _cell
    End Function

    ''' <summary>What the cell holding the formula shows.</summary>
    Protected Function Shown(pFormula As String) As String
        Return Typed(pFormula).DisplayText
    End Function

    ''' <summary>Asserts what each formula shows: pairs of formula, expected text.</summary>
    Protected Sub AssertShown(ParamArray pPairs As String())
        For _i = 0 To pPairs.Length - 1 Step 2
            Assert.True(pPairs(_i + 1) = Shown(pPairs(_i)), pPairs(_i) & " shows " & Shown(pPairs(_i)) & ", expected " & pPairs(_i + 1))
        Next
    End Sub

    ''' <summary>Puts a value in a cell of column Z (Z1, Z2...) for formulas to refer to.</summary>
    Protected Sub Cells(ParamArray pValues As Object())
        For _i = 0 To pValues.Length - 1
            Sheet("Z" & (_i + 1)).Value = CellValue.FromObject(pValues(_i))
        Next
    End Sub

    Protected Shared Function Iso(pDate As Date) As String
        Return pDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
