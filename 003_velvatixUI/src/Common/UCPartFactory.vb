Imports System.Reflection

''' <summary>
''' Builds the part (UCBase) a command opens: a part class of this library whose name is the command's shortcut
''' (e.g. "TransferInUC", "DDBUC", "PDFViewUC"), the short names the program uses ("TIUC", "DDB", "DDBL", "VOCA",
''' "WFTQ", "FORMS", the imports' "ADHI" and "WOI", and the home tiles' "Language", "Skin", "Image"), or BOEditUC for a
''' business object shortcut "velvatix.bo.&lt;Class&gt;". An unknown command gives an ErrorUC that says so.
''' </summary>
Public NotInheritable Class UCPartFactory
    Private Shared ReadOnly _aliases As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"TIUC", "TransferInUC"}, {"DDB", "DDBUC"}, {"DDBL", "DashboardGalleryUC"}, {"VOCA", "VOCAQUC"},
        {"WFTQ", "WFTQUC"}, {"FORMS", "FORMQUC"}, {"Language", "LanguageUC"}, {"Skin", "SkinUC"}, {"Image", "ImageViewUC"},
        {"ADHI", "ADHIUC"}, {"WOI", "WOIUC"}}
    Private Shared _parts As Dictionary(Of String, Type)

    Private Sub New()
    End Sub

    ''' <summary>The part classes of this library by class name.</summary>
    Private Shared Function Parts() As Dictionary(Of String, Type)
        If _parts Is Nothing Then
            Dim d As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)
            For Each t In GetType(UCBase).Assembly.GetTypes()
                If GetType(UCBase).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso
                    (t.GetConstructor({GetType(velvatixCmdArgs)}) IsNot Nothing OrElse t.GetConstructor(Type.EmptyTypes) IsNot Nothing) Then d(t.Name) = t
            Next
            _parts = d
        End If
        Return _parts
    End Function

    Public Shared Function GetPart(args As velvatixCmdArgs) As UCBase
        Dim shortCut = If(args?.ShortCut, String.Empty)
        If System.Text.RegularExpressions.Regex.IsMatch(shortCut, "^velvatix\.bo\.", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            Return New BOEditUC(args)
        End If
        Dim name As String = Nothing
        If Not _aliases.TryGetValue(shortCut, name) Then name = shortCut.Leaf
        Dim t As Type = Nothing
        If Parts().TryGetValue(name, t) Then
            Try
                If t.GetConstructor({GetType(velvatixCmdArgs)}) Is Nothing Then Return CType(Activator.CreateInstance(t), UCBase)
                Return CType(Activator.CreateInstance(t, args), UCBase)
            Catch ex As TargetInvocationException
                TextLogger.Log(ex.InnerException)
                Return New ErrorUC("Command {0} can not be opened: {1}", shortCut, ex.InnerException.Message)
            End Try
        End If
        Return New ErrorUC(args)
    End Function

    ''' <summary>The command that edits the items of an info list type: "velvatix.BO.XXXInfoList" gives "velvatix.bo.XXX".</summary>
    Public Shared Function Info2Cmd(typeName As String) As String
        If String.IsNullOrEmpty(typeName) Then Return String.Empty
        Dim m = System.Text.RegularExpressions.Regex.Match(typeName, "^(?<ns>.*\.)?(?<cls>\w+?)InfoList$")
        If Not m.Success Then Return String.Empty
        Return ("velvatix.bo." & m.Groups("cls").Value).ToLowerInvariant()
    End Function
End Class
