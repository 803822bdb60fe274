' Holds process-wide shared objects and settings: the transaction manager that cTransferMgr's
' timers check, a database options manager, the required database version, and the server and
' local directories used for update and backup downloads.
Imports System.Data.SqlClient
Imports System.IO.Path
Imports System.Reflection
Imports Syvoza.slTools
Imports Syvoza.slBase

Public Module defs

    Public gTxMgr As New TransactionMgr
    Public gDBConfigMgr As New cDBOptMgr
    Public Const COMPATIBLE_DATABASE_VERSION = 533

    Friend Const DB_SA_USER = "ÆÉßÜ¦ÏÉå"
    Friend Const DB_SA_PASS = "æ—ÀŒ›Ñ‹" & ChrW(&H9D)

    Friend ServerUpdateDirectory As String = "/Updates/"
    Friend ServerTransferBackupDirectory As String = "/Backup/"
    ''' <summary>
    ''' Local update folder, created by the cTransferMgr constructor when missing.
    ''' </summary>
    Public ClientUpdateDirectory As String = slTools.defs.gStartupPath & "\Updates"

End Module
