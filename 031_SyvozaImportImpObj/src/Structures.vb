''' <summary>
''' Level of a message of the import report. The category importer names them warnINFO..warnREPORT,
''' the till importer Basic..debug; a message is shown when its level is at most
''' importMgr.warningLevel.
''' </summary>
Public Enum warningLevelEnum
    Basic = 0
    Normal = 1
    Verbose = 2
    debug = 3
    warnWARNING = 0
    warnREPORT = 1
    warnINFO = 1
    warnCHANGE = 2
End Enum

''' <summary>
''' One sale line in CVente.detail (30 bytes): article number (4-byte integer), sale price,
''' discount (6-byte reals), discount type (2-byte integer), VAT rate and purchase price (reals).
''' </summary>
Public Structure CDetailVente
    <VBFixedString(4)> Public article As String
    <VBFixedString(6)> Public pVente As String
    <VBFixedString(6)> Public remise As String
    <VBFixedString(2)> Public typeRemise As String
    <VBFixedString(6)> Public tva As String
    <VBFixedString(6)> Public pAchat As String
End Structure

''' <summary>
''' One payment in CVente.reglement (24 bytes): a text of up to 10 characters with its length
''' byte, the payment type byte (1 cash, 2 cheque, 3 card, 4 deposit/credit note, 5 voucher),
''' the amount and the amount in currency (6-byte reals).
''' </summary>
Public Structure CReglVente
    Public sLibelle As Byte
    <VBFixedString(10)> Public libelle As String
    Public typeRegl As Byte
    <VBFixedString(6)> Public montant As String
    <VBFixedString(6)> Public montantDevise As String
End Structure
