Imports System.Configuration

Namespace Context

    ''' <summary>Who works on what: the user, the business entity and ledger, and the working modes of this session.</summary>
    ''' <remarks>Starting values come from the program's appSettings (keys velvatix.User, velvatix.BE, velvatix.LDG,
    ''' velvatix.DebugMode, velvatix.DesignMode, velvatix.FinanceAmountFormat); the program may change them while it runs.</remarks>
    Public NotInheritable Class velvatixContext
        Private Sub New()
        End Sub

        Private Shared Function Setting(pKey As String, pDefault As String) As String
            Dim _value = ConfigurationManager.AppSettings("velvatix." & pKey)
            Return If(String.IsNullOrWhiteSpace(_value), pDefault, _value.Trim())
        End Function

        Private Shared _userCode As String = Setting("User", Environment.UserName)
        Private Shared _beCode As String = Setting("BE", "BE1")
        Private Shared _ldg As String = Setting("LDG", "A")

        ''' <summary>The code of the signed-in user: the setting velvatix.User, else the system user name.</summary>
        Public Shared Property CurrentUserCode As String
            Get
                Return _userCode
            End Get
            Set(value As String)
                _userCode = value
            End Set
        End Property

        ''' <summary>The business entity (company) the user works in.</summary>
        Public Shared Property CurrentBECode As String
            Get
                Return _beCode
            End Get
            Set(value As String)
                _beCode = value
            End Set
        End Property

        ''' <summary>The ledger of the business entity the user posts to.</summary>
        Public Shared Property CurrentLDG As String
            Get
                Return _ldg
            End Get
            Set(value As String)
                _ldg = value
            End Set
        End Property

        ''' <summary>Debug mode: parts log more and offer their design commands.</summary>
        Public Shared Property DebugMode As Boolean = Setting("DebugMode", "False").MatchesRegExp("^(Y|1|True)$", True)

        ''' <summary>Design mode: dashboards and forms may be customised.</summary>
        Public Shared Property DesignMode As Boolean = Setting("DesignMode", "False").MatchesRegExp("^(Y|1|True)$", True)

        ''' <summary>The display format of finance amounts.</summary>
        Public Shared Property FormatStr_FinanceAmount As String = Setting("FinanceAmountFormat", "#,##0.00")

        ''' <summary>True when the library runs inside Excel as an add-in; the velvatix program runs on its own, so False
        ''' unless the host sets it.</summary>
        Public Shared Property RunsAsExcelAddin As Boolean

        Public Shared Function IsExcelAddin() As Boolean
            Return RunsAsExcelAddin
        End Function
    End Class

End Namespace
