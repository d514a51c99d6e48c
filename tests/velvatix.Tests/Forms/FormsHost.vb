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
End Class
