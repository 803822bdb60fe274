''' <summary>
''' Global values shared by every program: connection status codes, framework versions, the
''' company (licence) code, the startup folder, the trace configuration file and the dialogs'
''' back color.
''' </summary>
Public Module defs

    ''' <summary>
    ''' Result of a connection check. Success, NoError, succeeded and Cnx are names of the same
    ''' status used by different callers.
    ''' </summary>
    Public Enum ConnectionStatus
        Success = 0
        NoError = 0
        succeeded = 0
        Cnx = 0
        ClientComputerDisconnected = 1
        ServerComputerDisconnected = 2
        SQLServerDisconnected = 3
        AccessDenied = 4
    End Enum

    ''' <summary>
    ''' .NET Framework versions checked by cTools.HasFrameworkInstalled; fw48 is another name of v48.
    ''' </summary>
    Public Enum FWVersion
        v35SP1
        v40
        v48
        fw48 = v48
    End Enum

    ''' <summary>
    ''' The trace of the running program, created by CBaseTrace.GetTracePtr.
    ''' </summary>
    Public trReal As CBaseTrace

    ''' <summary>
    ''' Company (licence) code of this installation; empty until the workstation is initialised.
    ''' </summary>
    Public gCompanyCode As String = ""

    ''' <summary>
    ''' Folder of the running program.
    ''' </summary>
    Public gStartupPath As String = Application.StartupPath

    ''' <summary>
    ''' File holding the trace level of each module ("Project.Module" and its level), written by
    ''' the trace set-up tool and read by CBaseTrace.
    ''' </summary>
    Public gTraceFileName As String = IO.Path.Combine(Application.StartupPath, "TraceConfig.xml")

    ''' <summary>
    ''' Back color of the dialogs, set from the workstation's visual style.
    ''' </summary>
    Public gDialogsBackColor As Color = SystemColors.Control

End Module
