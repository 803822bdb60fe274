' Holds the shared label page manager and the default codes used for the I 2/5 and EAN-13
' barcodes.
Imports Syvoza.slTools

Public Module Defs
	Public gEtiqPageMgr As cEtiqPageManager
	Public Const DEFAULT_I25_CODE As String = "123456"
       Public Const DEFAULT_EAN13_CODE As String = "555555500001"
   End Module
