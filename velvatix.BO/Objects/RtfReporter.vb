' velvatix.BO core: RtfReporter, Word reports (RTF) made from an RTF template and the program's data.

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace BO

    ''' <summary>
    ''' The template is "&lt;code&gt;.rtf" in the template folder (FlexcelRepository.GetTemplateFolder); without one, a plain
    ''' document titled with the code. A tag &lt;#Name&gt; takes the variable's value; a tag &lt;#Table&gt; takes that table's rows
    ''' (one line each, values separated by tabs, its column names first); a table that no tag takes is added at the end.
    ''' </summary>
    Partial Public Class RtfReporter

        Public Sub New()
        End Sub

        Private Shared Function Esc(pText As String) As String
            Dim sb As New StringBuilder
            For Each ch In If(pText, String.Empty)
                Select Case ch
                    Case "\"c, "{"c, "}"c : sb.Append("\"c).Append(ch)
                    Case vbLf(0) : sb.Append("\line ")
                    Case vbCr(0)
                    Case Else
                        If AscW(ch) > 127 Then sb.Append("\u").Append(AscW(ch)).Append("?") Else sb.Append(ch)
                End Select
            Next
            Return sb.ToString()
        End Function

        Private Shared Function TableText(pTable As DataTable) As String
            Dim sb As New StringBuilder
            sb.Append("\b ").Append(Esc(String.Join(vbTab, pTable.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))).Replace(vbTab, "\tab ")).Append("\b0\par ")
            For Each r As DataRow In pTable.Rows
                sb.Append(Esc(String.Join(vbTab, r.ItemArray.Select(Function(o) Convert.ToString(o)))).Replace(vbTab, "\tab ")).Append("\par ")
            Next
            Return sb.ToString()
        End Function

        ''' <summary>The report's RTF text.</summary>
        Private Shared Function Build(pData As Object, pTemplate As String, pVariables As Dictionary(Of String, String)) As String
            Dim vars = If(pVariables, New Dictionary(Of String, String))
            Dim tables As New List(Of DataTable)
            Dim q = TryCast(pData, SQLBuilder.QD)
            If q IsNot Nothing Then
                q = q.Clone()
                q.DecorateFilters(vars)
                tables.Add(q.Extract("", ""))
            ElseIf TypeOf pData Is DataTable Then
                tables.Add(CType(pData, DataTable))
            ElseIf TypeOf pData Is IEnumerable Then
                tables.AddRange(CType(pData, IEnumerable).OfType(Of DataTable)())
            End If
            tables.RemoveAll(Function(t) t.TableName = "Fake")
            Dim fn = Path.Combine(FlexcelRepository.GetTemplateFolder(), Path.GetFileNameWithoutExtension(If(pTemplate, "report")) & ".rtf")
            Dim rtf = If(File.Exists(fn), File.ReadAllText(fn), "{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 {\b\fs28 " & Esc(pTemplate) & "}\par\par }")
            Dim used As New List(Of DataTable)
            rtf = Regex.Replace(rtf, "<#(\w+)>", Function(m)
                                                    Dim t = tables.FirstOrDefault(Function(x) String.Equals(x.TableName, m.Groups(1).Value, StringComparison.OrdinalIgnoreCase))
                                                    If t IsNot Nothing Then used.Add(t) : Return TableText(t)
                                                    Return If(vars.ContainsKey(m.Groups(1).Value), Esc(vars(m.Groups(1).Value)), String.Empty)
                                                End Function)
            Dim rest = String.Concat(tables.Where(Function(t) Not used.Contains(t)).Select(Function(t) "\par " & TableText(t)))
            Dim last = rtf.LastIndexOf("}"c)
            Return If(last < 0, rtf & rest, rtf.Substring(0, last) & rest & rtf.Substring(last))
        End Function

        ''' <summary>Writes the Word report over the template's report file (RtfRepository.GetReportFileName) and returns it.</summary>
        Public Shared Function CreateReport(pData As Object, pTemplate As String, pVariables As Dictionary(Of String, String)) As String
            Dim fn = RtfRepository.GetReportFileName(pTemplate)
            File.WriteAllText(fn, Build(pData, pTemplate, pVariables), Encoding.ASCII)
            Return fn
        End Function

        ''' <summary>Writes the Word report into a file of its own (template name and time) and returns it.</summary>
        Public Shared Function CreateReportFile(pData As Object, pTemplate As String, pVariables As Dictionary(Of String, String)) As String
            Dim fn = Path.ChangeExtension(FlexcelRepository.GetReportFileNameWithTimeStamp(pTemplate, False), ".rtf")
            File.WriteAllText(fn, Build(pData, pTemplate, pVariables), Encoding.ASCII)
            Return fn
        End Function
    End Class

End Namespace
