Imports velvatix.Helper
Imports velvatix.UI

''' <summary>A host for parts under test: keeps the alerts and commands the part sends.</summary>
Public Class FormsHost
    Implements IContainerHost
    Public ReadOnly Alerts As New List(Of velvatixCmdArgs)
    Public ReadOnly Commands As New List(Of velvatixCmdArgs)
    Public ReadOnly Handlers As New List(Of FormClosingEventHandler)

    Public Sub LaunchCmd(pActivator As DevExpress.XtraBars.Docking2010.Views.WindowsUI.BaseTile) Implements IContainerHost.LaunchCmd
    End Sub
    Public Sub LaunchCmd(CmdArgs As velvatixCmdArgs, Optional FormClosingHandler As FormClosingEventHandler = Nothing) Implements IContainerHost.LaunchCmd
        Commands.Add(CmdArgs)
        If FormClosingHandler IsNot Nothing Then Handlers.Add(FormClosingHandler)
    End Sub
    Public Sub Alert(Args As velvatixCmdArgs) Implements IContainerHost.Alert
        Alerts.Add(Args)
        Console.WriteLine("ALERT " & Args._AlertText & If(TypeOf Args.BO Is Exception, CType(Args.BO, Exception).ToString(), ""))
    End Sub
    Public Sub PartClose(part As DevExpress.XtraBars.Docking2010.Views.WindowsUI.IContentContainer) Implements IContainerHost.PartClose
    End Sub
    Public Function FindPart(CmdArgs As velvatixCmdArgs) As UCBase Implements IContainerHost.FindPart
        Return Nothing
    End Function

    ''' <summary>The part a link opens, shown in a form of its own (900 x 700), wired to the host when one is given.</summary>
    Public Shared Function ShowPart(pLink As String, Optional pHost As IContainerHost = Nothing) As UCBase
        Dim part = UCPartFactory.GetPart(velvatixCmdArgs.NewArgsFromURLLink(pLink))
        If pHost IsNot Nothing Then part.WireUpTo(pHost)
        Dim f As New Form With {.ShowInTaskbar = False, .Size = New Size(900, 700)}
        part.Dock = DockStyle.Fill
        f.Controls.Add(part)
        f.Show()
        Application.DoEvents()
        Return part
    End Function

    ''' <summary>Runs pAction on the first shown form of type T (matching pWhere), e.g. a modal dialog that blocks the caller.</summary>
    Public Shared Sub WhenShown(Of T As Form)(pAction As Action(Of T), Optional pWhere As Func(Of T, Boolean) = Nothing)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim f = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(x) x.Visible AndAlso (pWhere Is Nothing OrElse pWhere(x)))
                                   If f Is Nothing Then Return
                                   timer.Stop()
                                   pAction(f)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>The first control of type T under the parent (depth first).</summary>
    Public Shared Function Find(Of T As Control)(pParent As Control) As T
        For Each c As Control In pParent.Controls
            If TypeOf c Is T Then Return CType(c, T)
            Dim f = Find(Of T)(c)
            If f IsNot Nothing Then Return f
        Next
        Return Nothing
    End Function
End Class

''' <summary>A query sheet (UCSheet) over a list: the employees unless another is given.</summary>
Public Class TestSheet
    Inherits UCSheet
    Public Sub New(pArgs As velvatixCmdArgs, Optional pList As BO.IQueryWorkSheet = Nothing)
        MyBase.New(pArgs)
        _List = If(pList, BO.HR.EMPInfoList.GetEMPInfoList())
    End Sub

    ''' <summary>Employees E1 Anna and E2 Ben in table EMP.</summary>
    Public Shared Sub SaveEmployees()
        Dim t As New DataTable("EMP")
        t.Columns.Add("EmplCode") : t.Columns.Add("FirstName")
        t.Rows.Add("E1", "Anna") : t.Rows.Add("E2", "Ben")
        BO.DataStore.Save(t)
    End Sub
End Class
