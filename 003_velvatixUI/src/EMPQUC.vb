' Shows all employees in a grid sheet that uses the "EMP" layout code. The list is loaded once in
' the constructor. On each refresh it is fetched again, rebound, and then handed to the base
' refresh. The default layout supplies six name and contact columns.
Imports velvatix.Helper
Imports System.ComponentModel

Public Class EMPQUC
    Inherits velvatix.UI.UCSheet

    Sub New(ByVal Args As velvatixCmdArgs)
        ' This call is required by the designer.
        MyBase.New
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _args = Args
        _List = velvatix.BO.HR.EMPInfoList.GetEMPInfoList()
    End Sub

    Public Overrides Function GetIdValue() As Object
        Return GetType(EMPQUC).ToString
    End Function

    ''' <summary>Refresh reads the employees again.</summary>
    Public Overrides Sub RefreshUCPart()
        _List = velvatix.BO.HR.EMPInfoList.GetEMPInfoList()
        ' Rebinding happens before the base refresh, so the base works against the newly fetched
        ' list.
        BindBO()
        MyBase.RefreshUCPart()
    End Sub

    Protected Overrides ReadOnly Property GetLayoutCode() As String
        Get
            Return "EMP"
        End Get
    End Property

    Protected Overrides Function Get_DefaultLayout() As velvatix.BO.GridExCol()
        Return New velvatix.BO.GridExCol() {New velvatix.BO.GridExCol("EmplCode", True),
                                        New velvatix.BO.GridExCol("FirstName", True),
                                        New velvatix.BO.GridExCol("MidName", True),
                                        New velvatix.BO.GridExCol("LastName", True),
                                        New velvatix.BO.GridExCol("Email", True),
                                        New velvatix.BO.GridExCol("Nationality", True)}
    End Function

End Class
