Namespace BO

    ''' <summary>The employee records: table EMP (EmplCode, FirstName, LastName, UserCode, Superior, WLO = work location).</summary>
    Friend Module Staff
        Friend Function Employees() As DataTable
            Return DataStore.Load("EMP")
        End Function

        Private Function Field(pTable As DataTable, pRow As DataRow, ParamArray pNames As String()) As String
            Return SpreadArgs.Text(pRow, SpreadArgs.Col(pTable, pNames))
        End Function

        Friend Function Find(pTable As DataTable, pEmpCode As String) As DataRow
            Return pTable.AsEnumerable().FirstOrDefault(Function(r) Code(pTable, r).Equals(pEmpCode, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>The current user's employee record (by UserCode, else by EmplCode).</summary>
        Friend Function Mine(pTable As DataTable) As DataRow
            Dim _user = SpreadArgs.CurrentUser()
            Return If(pTable.AsEnumerable().FirstOrDefault(Function(r) Field(pTable, r, "UserCode").Equals(_user, StringComparison.OrdinalIgnoreCase)), Find(pTable, _user))
        End Function

        Friend Function Code(pTable As DataTable, pRow As DataRow) As String
            Return Field(pTable, pRow, "EmplCode", "Code")
        End Function

        Friend Function Superior(pTable As DataTable, pRow As DataRow) As String
            Return Field(pTable, pRow, "Superior", "Boss", "ReportTo")
        End Function

        ''' <summary>Codes of the staff under an employee, comma-separated: direct reports for pLevels = 1, down to
        ''' pLevels levels, all levels for pLevels &lt;= 0.</summary>
        Friend Function StaffOf(pTable As DataTable, pEmpCode As String, pLevels As Integer) As String
            Dim _found As New List(Of String), _boss As New List(Of String) From {pEmpCode}, _level = 0
            Do While _boss.Count > 0 AndAlso (pLevels <= 0 OrElse _level < pLevels)
                Dim _next = pTable.AsEnumerable().Where(Function(r) _boss.Contains(Superior(pTable, r), StringComparer.OrdinalIgnoreCase)).
                    Select(Function(r) Code(pTable, r)).Where(Function(c) c <> String.Empty AndAlso Not _found.Contains(c) AndAlso Not c.Equals(pEmpCode, StringComparison.OrdinalIgnoreCase)).ToList()
                _found.AddRange(_next)
                _boss = _next
                _level += 1
            Loop
            Return String.Join(",", _found)
        End Function
    End Module

    ''' <summary>MyStaff([levels]): the staff under the current user's employee record, comma-separated (direct
    ''' reports by default; levels 0 or "ALL" for every level below).</summary>
    Public Class MyStaff_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _t = Staff.Employees()
            Dim _me = Staff.Mine(_t)
            If _me Is Nothing Then Return String.Empty
            Return Staff.StaffOf(_t, Staff.Code(_t, _me), If(ArgStr(args, 0).Equals("ALL", StringComparison.OrdinalIgnoreCase), 0, CInt(ArgNum(args, 0, 1))))
        End Function
    End Class

    ''' <summary>StaffOf(employee): the direct reports of an employee, comma-separated.</summary>
    Public Class StaffOf_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Return Staff.StaffOf(Staff.Employees(), ArgStr(args, 0), 1)
        End Function
    End Class

    ''' <summary>MyBoss(): the superior of the current user's employee record.</summary>
    Public Class MyBoss_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _t = Staff.Employees()
            Return Staff.Superior(_t, Staff.Mine(_t))
        End Function
    End Class

    ''' <summary>BossOf(employee): the superior of an employee.</summary>
    Public Class BossOf_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _t = Staff.Employees()
            Return Staff.Superior(_t, Staff.Find(_t, ArgStr(args, 0)))
        End Function
    End Class

    ''' <summary>MyWLO([field]): the work location of the current user's employee record; with a field name, that
    ''' field of the location's record in table WLO (Code, Descriptn, ...).</summary>
    Public Class MyWLO_Imp
        Inherits SpreadImpBase
        Public Overrides Function Evaluate(args As Object()) As Object
            Dim _t = Staff.Employees()
            Dim _wlo = SpreadArgs.Text(Staff.Mine(_t), SpreadArgs.Col(_t, "WLO", "WorkLocation"))
            Dim _field = ArgStr(args, 0)
            If _field = String.Empty OrElse _wlo = String.Empty Then Return _wlo
            Dim _loc = DataStore.Load("WLO")
            Dim _c = SpreadArgs.Col(_loc, "Code")
            If _c Is Nothing Then Return String.Empty
            Return SpreadArgs.Text(_loc.AsEnumerable().FirstOrDefault(Function(r) SpreadArgs.Text(r, _c).Equals(_wlo, StringComparison.OrdinalIgnoreCase)), SpreadArgs.Col(_loc, _field))
        End Function
    End Class

End Namespace
