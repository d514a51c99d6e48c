Imports Csla.Core

Namespace BO.Gadget

    ''' <summary>A gadget placed on a dashboard: its id and type (class name).</summary>
    <Serializable()>
    Public Class ChildGadget
        Public Property GadgetId As String
        Public Property GadgetType As String
    End Class

    ''' <summary>
    ''' A dashboard page of an entity (DTB): number (DdbPage), description, owner and sharing, the gallery group it shows
    ''' in (Group), suspension, its parameters P0..P10/L0..L9 (the dashboard variables), its gadgets and layout.
    ''' Kept in the data-store table "DDB", one row per page.
    ''' </summary>
    Public Class DDB
        Inherits BusinessBase
        Implements IGalleryItem

        Public _DTB As String = String.Empty
        Public _ddbLayout As String = String.Empty
        Public _readVersion As String = String.Empty
        Public _IsHiddenBySecuritySetting As Boolean
        Public _parametersChanged As Boolean
        Public ReadOnly _gadgets As New Dictionary(Of String, ChildGadget)
        Public ReadOnly _dirtyVariables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _variables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Property DdbPage As String = String.Empty
        Public Property Description As String = String.Empty
        Public Property Owner As String = String.Empty
        Public Property Share As Boolean
        Public Property Suspend As String = String.Empty
        Public Property Group As String = String.Empty
        ''' <summary>The entities (besides its own) the dashboard is offered in, as typed in its settings.</summary>
        Public Property Entities As String = String.Empty
        Public Property Settings As XElement

        Public ReadOnly Property Code As String
            Get
                Return DdbPage
            End Get
        End Property

        Public ReadOnly Property Category As String
            Get
                Return Group
            End Get
        End Property

#Region "Parameters P0..P10, L1"
        ' Setting a parameter (the settings panel binds to them) changes the variable as UpdateVariables does.
        Private Function GetVar(n As String) As String
            Dim v As String = Nothing
            Return If(_variables.TryGetValue(n, v), v, String.Empty)
        End Function
        Private Sub SetVar(n As String, v As String)
            _variables(n) = If(v, String.Empty)
        End Sub
        Public Property P0 As String
            Get
                Return GetVar("P0")
            End Get
            Set(value As String)
                UpdateVariables("P0", value, False)
            End Set
        End Property
        Public Property P1 As String
            Get
                Return GetVar("P1")
            End Get
            Set(value As String)
                UpdateVariables("P1", value, False)
            End Set
        End Property
        Public Property P2 As String
            Get
                Return GetVar("P2")
            End Get
            Set(value As String)
                UpdateVariables("P2", value, False)
            End Set
        End Property
        Public Property P3 As String
            Get
                Return GetVar("P3")
            End Get
            Set(value As String)
                UpdateVariables("P3", value, False)
            End Set
        End Property
        Public Property P4 As String
            Get
                Return GetVar("P4")
            End Get
            Set(value As String)
                UpdateVariables("P4", value, False)
            End Set
        End Property
        Public Property P5 As String
            Get
                Return GetVar("P5")
            End Get
            Set(value As String)
                UpdateVariables("P5", value, False)
            End Set
        End Property
        Public Property P6 As String
            Get
                Return GetVar("P6")
            End Get
            Set(value As String)
                UpdateVariables("P6", value, False)
            End Set
        End Property
        Public Property P7 As String
            Get
                Return GetVar("P7")
            End Get
            Set(value As String)
                UpdateVariables("P7", value, False)
            End Set
        End Property
        Public Property P8 As String
            Get
                Return GetVar("P8")
            End Get
            Set(value As String)
                UpdateVariables("P8", value, False)
            End Set
        End Property
        Public Property P9 As String
            Get
                Return GetVar("P9")
            End Get
            Set(value As String)
                UpdateVariables("P9", value, False)
            End Set
        End Property
        ''' <summary>The selection list variable: values joined by "|" (select/unselect commands edit it).</summary>
        Public Property L1 As String
            Get
                Return GetVar("L1")
            End Get
            Set(value As String)
                UpdateVariables("L1", value, False)
            End Set
        End Property
        Public Property P10 As String
            Get
                Return GetVar("P10")
            End Get
            Set(value As String)
                UpdateVariables("P10", value, False)
            End Set
        End Property
#End Region

        ''' <summary>"Delay update" per variable: a change of a lazy variable waits for the next refresh of the dashboard.</summary>
        Public Property P1IsLazy As Boolean
        Public Property P2IsLazy As Boolean
        Public Property P3IsLazy As Boolean
        Public Property P4IsLazy As Boolean
        Public Property P5IsLazy As Boolean
        Public Property P6IsLazy As Boolean
        Public Property P7IsLazy As Boolean
        Public Property P8IsLazy As Boolean
        Public Property P9IsLazy As Boolean
        Public Property P10IsLazy As Boolean
        Public Property L1IsLazy As Boolean

        Private Function IsLazy(pVariable As String) As Boolean
            Dim p = GetType(DDB).GetProperty(pVariable & "IsLazy", Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.IgnoreCase)
            Return p IsNot Nothing AndAlso CBool(p.GetValue(Me, Nothing))
        End Function

        ''' <summary>The dashboard variables (P0..P10, L0..L9 and named ones) with their current values.</summary>
        Public Function GetDashboardVariables() As Dictionary(Of String, String)
            Return New Dictionary(Of String, String)(_variables, StringComparer.OrdinalIgnoreCase)
        End Function

        ''' <summary>Sets a variable; it is marked dirty (gadgets monitoring it refresh) unless the change is lazy.</summary>
        Public Sub UpdateVariables(pVariable As String, pValue As String, pLazyMode As Boolean)
            If GetVar(pVariable) = If(pValue, String.Empty) Then Return
            SetVar(pVariable, pValue)
            _parametersChanged = True
            If Not pLazyMode AndAlso Not IsLazy(pVariable) Then _dirtyVariables(pVariable) = If(pValue, String.Empty)
        End Sub

        Public Function GetLayoutCode() As String
            Return String.Format("DDB_{0}_{1}", _DTB, DdbPage)
        End Function

        Public Function GetBackupLayoutCode() As String
            Return String.Format("DDB_{0}_{1}_{2:yyyyMMddHHmmss}.dlo", _DTB, DdbPage, Date.Now)
        End Function

        ''' <summary>The description with {Key} / [Key] placeholders filled from the arguments.</summary>
        Public Function DecoratedDescription(pArgs As Dictionary(Of String, String)) As String
            Return Description.DecorateWithDictionary(pArgs)
        End Function

        ''' <summary>The dashboard as XML: its settings and parameters (the gadgets add their own elements).</summary>
        Public Function SaveToXml() As XElement
            Return New XElement("DDB", New XAttribute("DdbPage", DdbPage), New XAttribute("DTB", _DTB), New XElement("Description", Description),
                New XElement("Parameters", _variables.Select(Function(kv) New XElement("P", New XAttribute("name", kv.Key), New XAttribute("lazy", IsLazy(kv.Key)), kv.Value))))
        End Function

        Public Sub RestoreParametersFromXML(pXml As XElement)
            If pXml Is Nothing Then Return
            For Each p In pXml.Descendants("Parameters").Elements("P")
                SetVar(CStr(p.@name), p.Value)
                If CStr(p.@lazy) = "true" Then GetType(DDB).GetProperty(CStr(p.@name) & "IsLazy")?.SetValue(Me, True, Nothing)
            Next
        End Sub

        Public Sub DoShare()
            Share = True
            MarkDirty()
            Save()
        End Sub

        ''' <summary>A new, unsaved copy under the next free page number (or the given one).</summary>
        Public Function CloneDDB(pNewPage As String) As DDB
            Dim c = New DDB With {._DTB = _DTB, .Description = Description, .L1 = L1, .Owner = Helper.Context.velvatixContext.CurrentUserCode,
                .Group = Group, ._ddbLayout = _ddbLayout, .DdbPage = If(String.IsNullOrEmpty(pNewPage), NextPage(_DTB), pNewPage)}
            For Each kv In _variables
                c._variables(kv.Key) = kv.Value
            Next
            For Each kv In _gadgets
                c._gadgets(kv.Key) = kv.Value
            Next
            Return c
        End Function

        Public Shadows Function Save() As DDB
            MyBase.Save()
            _savedState = State()
            Return Me
        End Function

        Private _savedState As String

        ''' <summary>The stored fields as one text: the page is dirty when they differ from what was read or saved.</summary>
        Private Function State() As String
            Return String.Join("|", Description, Entities, Owner, Share, Suspend, Group, _ddbLayout, SaveToXml().ToString(),
                String.Join(";", _gadgets.Select(Function(kv) kv.Key & "=" & kv.Value.GadgetId)))
        End Function

        Public Overrides ReadOnly Property IsDirty As Boolean
            Get
                Return MyBase.IsDirty OrElse State() <> _savedState
            End Get
        End Property

        Public Sub DoDelete()
            Delete()
            Save()
        End Sub

        Public Overrides Function ToString() As String
            Return String.Format("{0} - {1}", DdbPage, Description)
        End Function

#Region "Store"
        Private Const TableName As String = "DDB"

        Private Shared Function Table() As DataTable
            Dim t = DataStore.Load(TableName)
            For Each c In {"DTB", "DdbPage", "Description", "L1", "Owner", "Share", "Suspend", "Grp", "Variables", "Gadgets", "Layout", "Entities"}
                If Not t.Columns.Contains(c) Then t.Columns.Add(c)
            Next
            Return t
        End Function

        Private Shared Function FromRow(r As DataRow) As DDB
            Dim d As New DDB With {._DTB = CStr(r("DTB")), .DdbPage = CStr(r("DdbPage")), .Description = Convert.ToString(r("Description")),
                .L1 = Convert.ToString(r("L1")), .Owner = Convert.ToString(r("Owner")), .Share = Convert.ToString(r("Share")) = "Y",
                .Suspend = Convert.ToString(r("Suspend")), .Group = Convert.ToString(r("Grp")), .Entities = Convert.ToString(r("Entities")), ._ddbLayout = Convert.ToString(r("Layout"))}
            Dim vars = Convert.ToString(r("Variables"))
            If vars <> "" Then d.RestoreParametersFromXML(XElement.Parse(vars))
            Dim gads = Convert.ToString(r("Gadgets"))
            If gads <> "" Then
                For Each g In XElement.Parse(gads).Elements("G")
                    d._gadgets(CStr(g.@item)) = New ChildGadget With {.GadgetId = CStr(g.@id), .GadgetType = CStr(g.@type)}
                Next
            End If
            d.MarkOld()
            d._savedState = d.State()
            Return d
        End Function

        Private Shared Function FindRow(t As DataTable, be As String, page As String) As DataRow
            Return t.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) Convert.ToString(r("DTB")) = be AndAlso Convert.ToString(r("DdbPage")) = page)
        End Function

        Protected Overrides Sub DataPortal_Insert()
            DataPortal_Update()
        End Sub

        Protected Overrides Sub DataPortal_Update()
            Dim t = Table()
            Dim r = FindRow(t, _DTB, DdbPage)
            If r Is Nothing Then
                r = t.NewRow()
                t.Rows.Add(r)
            End If
            r("DTB") = _DTB : r("DdbPage") = DdbPage : r("Description") = Description : r("L1") = L1 : r("Owner") = Owner
            r("Share") = If(Share, "Y", "N") : r("Suspend") = Suspend : r("Grp") = Group : r("Entities") = Entities : r("Layout") = _ddbLayout
            r("Variables") = SaveToXml().Element("Parameters").Parent.ToString()
            r("Gadgets") = New XElement("Gadgets", _gadgets.Select(Function(kv) New XElement("G", New XAttribute("item", kv.Key), New XAttribute("id", kv.Value.GadgetId), New XAttribute("type", kv.Value.GadgetType)))).ToString()
            DataStore.Save(t)
        End Sub

        Protected Overrides Sub DataPortal_DeleteSelf()
            Dim t = Table()
            Dim r = FindRow(t, _DTB, DdbPage)
            If r IsNot Nothing Then t.Rows.Remove(r)
            DataStore.Save(t)
        End Sub

        ''' <summary>The page number after the entity's highest one (4 digits).</summary>
        Friend Shared Function NextPage(be As String) As String
            Dim n = Table().Rows.Cast(Of DataRow)().Where(Function(r) Convert.ToString(r("DTB")) = be).Select(Function(r) Convert.ToString(r("DdbPage")).ToInteger()).DefaultIfEmpty(0).Max()
            Return String.Format("{0:0000}", n + 1)
        End Function

        ''' <summary>The entity's dashboard page (page text "0001", a number or "BE:page"); Nothing when there is none.</summary>
        Public Shared Function GetDDB(pId As String, pBE As String) As DDB
            Dim page = NormalizePage(pId)
            Dim r = FindRow(Table(), If(pBE, String.Empty), page)
            Return If(r Is Nothing, Nothing, FromRow(r))
        End Function

        Friend Shared Function NormalizePage(pId As String) As String
            Dim last = System.Text.RegularExpressions.Regex.Match(If(pId, ""), "[^:]+", System.Text.RegularExpressions.RegexOptions.RightToLeft).Value
            Return If(last.ToInteger() > 0, String.Format("{0:0000}", last.ToInteger()), last)
        End Function

        ''' <summary>A new empty dashboard of the current entity and user, under the next free page number.</summary>
        Public Shared Function BlankDDB() As DDB
            Dim be = Helper.Context.velvatixContext.CurrentBECode
            Return New DDB With {._DTB = be, .DdbPage = NextPage(be), .Owner = Helper.Context.velvatixContext.CurrentUserCode,
                .Description = Helper.SatResourceProxy.ResStr("New dashboard")}
        End Function

        ''' <summary>A placeholder dashboard shown when the page exists but may not be opened.</summary>
        Public Shared ReadOnly Property NotAccessibleDDB As DDB
            Get
                Return New DDB With {._IsHiddenBySecuritySetting = True, .Description = Helper.SatResourceProxy.ResStr("Not accessible")}
            End Get
        End Property

        ''' <summary>True when the id names a page that exists in another entity too (old v4.5 keys without the entity).</summary>
        Public Shared Function KeyDuplicatedV45(pBE As String, pId As String) As Boolean
            Dim page = NormalizePage(pId)
            Return Table().Rows.Cast(Of DataRow)().Where(Function(r) Convert.ToString(r("DdbPage")) = page).Select(Function(r) Convert.ToString(r("DTB"))).Distinct().Count() > 1
        End Function

        Friend Shared Function AllPages() As List(Of DDB)
            Return Table().Rows.Cast(Of DataRow)().Select(AddressOf FromRow).ToList()
        End Function
#End Region
    End Class

    ''' <summary>A dashboard's entry in the list of dashboards.</summary>
    Public Class DDBInfo
        Public Property DTB As String
        Public Property DdbPage As String
        Public Property Description As String
    End Class

    ''' <summary>The dashboards of the data store: by link text, by page, the active (not suspended) ones.</summary>
    Public NotInheritable Class DDBInfoList
        Private Sub New()
        End Sub

        ''' <summary>The dashboard a link names ("BE:page", a page of the given entity, or the text of its description);
        ''' Nothing when there is none.</summary>
        Public Shared Function GetDDB_ByLinkText(pLinkText As String, pBE As String) As DDB
            If String.IsNullOrEmpty(pLinkText) Then Return Nothing
            Dim parts = pLinkText.Split(":"c)
            Dim be = If(parts.Length > 1, parts(0), pBE)
            Return If(DDB.GetDDB(parts(parts.Length - 1), be), DDB.AllPages().FirstOrDefault(Function(d) d._DTB = If(pBE, Helper.Context.velvatixContext.CurrentBECode) AndAlso
                String.Equals(d.Description, pLinkText, StringComparison.OrdinalIgnoreCase)))
        End Function

        Public Shared Function ContainsCode(pBE As String, pPage As String, ByRef pInfo As DDBInfo) As Boolean
            Dim d = DDB.GetDDB(pPage, pBE)
            pInfo = If(d Is Nothing, Nothing, New DDBInfo With {.DTB = d._DTB, .DdbPage = d.DdbPage, .Description = d.Description})
            Return d IsNot Nothing
        End Function

        ''' <summary>The dashboards of the current entity that are not suspended.</summary>
        Public Shared ReadOnly Property GetActiveDDBInfoList As List(Of DDB)
            Get
                Dim be = Helper.Context.velvatixContext.CurrentBECode
                Return DDB.AllPages().Where(Function(d) d._DTB = be AndAlso d.Suspend <> "S").ToList()
            End Get
        End Property
    End Class

End Namespace
