' Declares the enumerations the label module shares (label kinds, control kinds, field identifiers
' for each label kind, price coding modes, sort orders) and a Utils class of shared helpers. The
' helpers read nullable row fields with a fallback, clear print lists after a confirmation, tell
' whether the current station has a default label format, build a sort column list from station
' settings, encode prices as label text, and queue labels for printing. Most helpers read MyPoste
' settings and pass MyPoste.PosteId to the stored procedures. With Option Strict Off,
' MyGetAttribute and EncodeValue can rely on implicit run-time conversions.
Option Strict Off

Imports cFmtLabel = Syvoza.slEtiq.LabelProduct.cFmtLabel
Imports Syvoza.slConnect.defs
Imports Syvoza.slBase.defs
Imports Syvoza.slBase
Imports Syvoza.slTools
Imports Syvoza.slTools.cTools
Imports Syvoza.slCommun
Imports Syvoza.slConnect
Imports C1.Data
''' <summary>
''' Backed by Short, with Aucun = -1 as the no-type value. The aliases share the underlying numbers,
''' so an alias compares equal to its base member. artspe has no alias.
''' </summary>
Public Enum typeEtiqEnum As Short
	Aucun = -1
	product = 0
	fidel = 1
	artspe = 2
	colis = 3
	' Names used by the label editor, the back office and the till for the same types.
	typeProduit = product
	cteProduct = product
	Article = product
	Articles = product
	ArticleSaisie = product
	typeFidelite = fidel
	FidCard = fidel
	CarteFidelite = fidel
	typeColis = colis
	etiqColis = colis
End Enum

''' <summary>
''' GetEtiqListSort casts MyPoste.PrintEtiqSort to this enum, so renumbering a member changes which
''' column list a given setting value produces.
''' </summary>
Public Enum PrintEtiqSort
	undefined = 0
	id = 1
	idArt = 2
	model = 3
	cat = 4
	fourn = 5
End Enum

Public Enum ctrlTypeEnum
	[label]
	dbLabel
	barCode
	dbImage
	line
	selector
	' Names used by the label editor for the same types.
	cteLabel = [label]
	cteDBLabel = dbLabel
	ExtDBLabel = dbLabel
	cteBarCode = barCode
	cteImage = dbImage
	ctrlTypeLabel = [label]
	ctrlTypeSelector = selector
	ctrlTypeBarCode = barCode
	ctrlTypeImage = dbImage
End Enum

Public Enum barCodeTypeEnum
	EAN13 = 7
	I_2_5 = 10
End Enum

''' <summary>
''' endroit through PRevente are numbered 1 to 5. EncodeValue handles only 1 to 4, and throws for
''' PRevente and for Undefined (0).
''' </summary>
Public Enum codeTypeEnum As Byte
	endroit = 1
	envers
       code
       txMarque
	PRevente
	' Names used by the label editor: Undefined is the unset value, Normal and Rubisys the plain coding, typePRCoeff the P.V./P.R. coefficient.
	Undefined = 0
	Normal = endroit
	Rubisys = endroit
	typePRCoeff = PRevente
End Enum

Public Enum ProductLabelTypeEnum
	id = 0
	idMag
	mag
	initiales
	idArt
	EAN
	idMod
	model
	idFourn
	fourn
	couleur
	taille
	longueur
	scat
	cat
	pa
	pv
	pvs
	quantite
	observation
       pr1
       pr2
       pr3
       pr4
       pr5
       idTail
	idLong
	idPoste
	unite
	poids
       imageFile
       emplacement
       ''' <summary>
       ''' Numbering restarts at 100 here, so txMarqueCode2 through couleur2 are 101 to 107, and
       ''' emplacement = 31 ends the first run. A member inserted before emplacement shifts every
       ''' later member of that first run.
       ''' </summary>
       paCode = 100
       txMarqueCode2
       datePrint
       crit
       pvMinCode
       pvUnit
       pourcentRemise
       couleur2
   End Enum

   Public Enum FidelLabelTypeEnum
       id = 0
       idMag
       mag
       idIntitule
       nom
       prenom
       adr
       cp
       ville
       pays
       dateCreation
       adr2
       intitule
       nomComplet
       numInterne
       txFixe
   End Enum

   Public Enum ColisLabelTypeEnum
       idColis = 0
       idMag
       mag
       nom
       ean
       pv
       quantite
       id
       grille
       colisage
       idPoste
       idArt
       ''' <summary>
       ''' prCode jumps to 100 after idArt = 11.
       ''' </summary>
       prCode = 100
   End Enum

   Public Enum ArtSpeLabelTypeEnum
       id = 0
       idMag
       mag
       libelle
       pv
   End Enum

   ''' <summary>
   ''' Names the label editor gives the loyalty card fields (same values as FidelLabelTypeEnum).
   ''' </summary>
   Public Enum dbLabelEnum
       ''' <summary>
       ''' Each alias takes its value from a FidelLabelTypeEnum member, so renumbering that enum
       ''' changes these values as well.
       ''' </summary>
       FidelNumber = FidelLabelTypeEnum.id
       FidelMagasin = FidelLabelTypeEnum.mag
       FidelIntitule = FidelLabelTypeEnum.intitule
       FidelNom = FidelLabelTypeEnum.nom
       FidelPrenom = FidelLabelTypeEnum.prenom
       FidelPrenomNom = FidelLabelTypeEnum.nomComplet
       FidelAdrLigne1 = FidelLabelTypeEnum.adr
       FidelAdrLigne2 = FidelLabelTypeEnum.adr2
       FidelCP = FidelLabelTypeEnum.cp
       FidelVille = FidelLabelTypeEnum.ville
       FidelPays = FidelLabelTypeEnum.pays
       DateCreaFidel = FidelLabelTypeEnum.dateCreation
       FidelNumInterne = FidelLabelTypeEnum.numInterne
       FidelTxRemise = FidelLabelTypeEnum.txFixe
   End Enum

   ''' <summary>
   ''' Names the label editor gives the parcel fields (same values as ColisLabelTypeEnum).
   ''' </summary>
   Public Enum DBLabels
       ''' <summary>
       ''' Each alias takes its value from a ColisLabelTypeEnum member, for example codeProductRange
       ''' = prCode = 100.
       ''' </summary>
       codeFourn = ColisLabelTypeEnum.idColis
       codeLibelle = ColisLabelTypeEnum.nom
       EAN13fourn = ColisLabelTypeEnum.ean
       PVTTC = ColisLabelTypeEnum.pv
       colonneTaille = ColisLabelTypeEnum.grille
       colisage = ColisLabelTypeEnum.colisage
       codeArtDunMoisPur = ColisLabelTypeEnum.idArt
       codeProductRange = ColisLabelTypeEnum.prCode
   End Enum

   Public Class Utils
	''' <summary>
	''' The overload is chosen by the type of defaultValue. A DBNull field gives that default, and
	''' any other value is converted to the return type.
	''' </summary>
	Public Shared Function MyGetAttribute(ByVal row As C1DataRow, ByVal attribName As String, ByVal defaultValue As Integer) As Integer
		If row.Item(attribName) Is DBNull.Value Then
			Return defaultValue
		End If
		' With Option Strict Off this conversion happens at run time, so a non-null value that
		' cannot convert throws InvalidCastException here rather than returning the default.
		Return row.Item(attribName)
	End Function
	Public Shared Function MyGetAttribute(ByVal row As C1DataRow, ByVal attribName As String, ByVal defaultValue As String) As String
		If row.Item(attribName) Is DBNull.Value Then
			Return defaultValue
		End If
		Return row.Item(attribName)
	End Function
	Public Shared Function MyGetAttribute(ByVal row As C1DataRow, ByVal attribName As String, ByVal defaultValue As Boolean) As Boolean
		If row.Item(attribName) Is DBNull.Value Then
			Return defaultValue
		End If
		Return row.Item(attribName)
	End Function
       Public Shared Function MyGetAttribute(ByVal row As C1DataRow, ByVal attribName As String, ByVal defaultValue As Double) As Double
           If row.Item(attribName) Is DBNull.Value Then
               Return defaultValue
           End If
           Return row.Item(attribName)
       End Function

       Public Shared Sub DeleteEtiqList()

           Using frm As New frmDelEtiqConfirm

               If frm.ShowDialog(False) = DialogResult.Yes Then
                   ' Passes the station id only when the dialog's OnlyMyPoste is set, and 0
                   ' otherwise. The procedure runs only on a Yes answer.
                   SqlUtils.ExecSimpleProc("DeleteEtiqPrintMag", "idPoste", If(frm.OnlyMyPoste, MyPoste.PosteId, 0))
               End If
           End Using
       End Sub

       Public Shared Sub DeleteColisList()

           Using frm As New frmDelEtiqConfirm

               If frm.ShowDialog(True) = DialogResult.Yes Then
                   SqlUtils.ExecSimpleProc("DeleteColisPrintMag", "idPoste", If(frm.OnlyMyPoste, MyPoste.PosteId, 0))
               End If
           End Using
       End Sub

       Public Shared Sub DeleteFidelPrintList(ByVal opt As EtiqPrintOpt)

           ' Asks with a plain Yes/No message instead of the confirmation form, and passes opt
           ' through unchanged as the procedure's "opt" parameter.
           If SyvozaMessage.Show(My.Resources.TxtVoulezVousViderLaListeDesCartesDeFideliteAImprimer, My.Resources.TitleImpression, SyvozaMessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
               SqlUtils.ExecSimpleProc("DeleteFidelPrint", "opt", opt)
           End If
       End Sub

       Public Shared Function HasDefaultEtiq(ByVal type As typeEtiqEnum) As Boolean

           ' artspe, Aucun and any other value match no Case, so the function falls through and
           ' returns False, the default Boolean.
           Select Case type
               Case typeEtiqEnum.product
                   If MyPoste.TypeFormatEtiqProduct = TypeFormatEtiq.prgDefinedEtiq AndAlso MyPoste.DefaultProductEtiq > 0 Then
                       Return True
                   ElseIf MyPoste.TypeFormatEtiqProduct = TypeFormatEtiq.csvFileTemplate AndAlso MyPoste.DefaultProductEtiqFileFormat.Length <> 0 Then
                       Return True
                   Else
                       Return False
                   End If
               Case typeEtiqEnum.fidel
                   Return (MyPoste.DefaultFidelEtiq > 0)
               Case typeEtiqEnum.colis
                   Return (MyPoste.DefaultColisEtiq > 0)
           End Select
       End Function

       ''' <summary>
       ''' Builds a comma-separated list of column names. For example, with group-by-store on and
       ''' sort set to model, the result is "idMag, nomMod, nomCoul, idTail, idLong"; with both off
       ''' it is "".
       ''' </summary>
       Public Shared Function GetEtiqListSort() As String
           Dim val As String = ""

           If MyPoste.PrintEtiqGroupByMag Then
               val = "idMag, "
           End If
           Select Case CType(MyPoste.PrintEtiqSort, PrintEtiqSort)
               Case PrintEtiqSort.undefined
                   ' This assignment replaces the text instead of appending, which drops the
                   ' trailing ", " so the result is just "idMag".
                   If MyPoste.PrintEtiqGroupByMag Then val = "idMag"
               Case PrintEtiqSort.id
                   val &= "id"
               Case PrintEtiqSort.idArt
                   val &= "idArt"
               Case PrintEtiqSort.model
                   val &= "nomMod, nomCoul, idTail, idLong"
               Case PrintEtiqSort.cat
                   val &= "nomCat, nomMod, nomCoul, idTail, idLong"
               Case PrintEtiqSort.fourn
                   val &= "nomFourn, nomCat, nomMod, nomCoul, idTail, idLong"
           End Select
           Return val
       End Function

       ''' <summary>
       ''' ToString uses the current culture, and only a comma decimal separator is removed. For
       ''' example, 12.5 gives "0012,50", then "001250".
       ''' </summary>
       Public Shared Function EncodeValue(ByVal data As Double, ByVal codeType As codeTypeEnum, ByVal code As String) As String
           Dim result As String = ""

           Select Case codeType
               Case codeTypeEnum.endroit
                   Return data.ToString("0000.00").Replace(",", "")

               Case codeTypeEnum.envers
                   ' Reverses the characters, so "001250" becomes "052100".
                   Dim txt As String = data.ToString("0000.00").Replace(",", "")

                   For Each c As Char In txt
                       result = c & result
                   Next
                   Return result

               Case codeTypeEnum.code
                   ' Each digit indexes the zero-based code string, so code needs at least as many
                   ' characters as the highest digit plus one, or indexing throws. For example,
                   ' with "ABCDEFGHIJ", "001250" becomes "AABCFA".
                   Dim txt As String = data.ToString("0000.00").Replace(",", "")

                   For Each c As Char In txt
                       result &= code(Val(c))
                   Next
                   Return result

               Case codeTypeEnum.txMarque
                   ' The first digit becomes a letter (1 becomes 'A', 2 becomes 'B'), followed by
                   ' the next two characters. For example, 1.85 gives "1,85", then "185", then
                   ' "A85".
                   Dim txt As String = data.ToString("0.00").Replace(",", "")

                   result = Chr(Val(txt.Chars(0)) + 64) '1(ajouter 'A' moins 1=A)+64
                   result &= txt.Substring(1, 2)
                   Return result

               Case Else
                   ' Reached for Undefined, PRevente or any unnamed value.
                   Throw New SyvozaException("codeType " & codeType & " non reconnu.")
           End Select
       End Function

       ''' <summary>
       ''' Opens one data context for the whole batch and makes one AddEtiqArtPrint call per entry.
       ''' Each call passes the key, idMag, the count, this station's id and 0. An empty dictionary
       ''' makes no calls.
       ''' </summary>
       Public Shared Sub AddEtiqToPrint(ByVal idMag As Integer, ByVal etiqList As Dictionary(Of Long, Integer))

           Using cx As New dcEtiqDataContext(gDBConfigMgr.cxString)

               For Each kvp As KeyValuePair(Of Long, Integer) In etiqList
                   cx.AddEtiqArtPrint(kvp.Key, idMag, kvp.Value, MyPoste.PosteId, 0)
               Next
           End Using
       End Sub

       ''' <summary>
       ''' Same batch pattern as AddEtiqToPrint, but calling AddEtiqColisPrint.
       ''' </summary>
       Public Shared Sub AddEtiqColisToPrint(ByVal idMag As Integer, ByVal etiqList As Dictionary(Of Long, Integer))

           Using cx As New dcEtiqDataContext(gDBConfigMgr.cxString)

               For Each kvp As KeyValuePair(Of Long, Integer) In etiqList
                   cx.AddEtiqColisPrint(kvp.Key, idMag, kvp.Value, MyPoste.PosteId, 0)
               Next
           End Using
       End Sub

       ''' <summary>
       ''' Single-entry form of the overload above; it opens its own data context for one
       ''' AddEtiqColisPrint call.
       ''' </summary>
       Public Shared Sub AddEtiqColisToPrint(ByVal idMag As Integer, ByVal idColis As Long, ByVal qtt As Integer)

           Using cx As New dcEtiqDataContext(gDBConfigMgr.cxString)

               cx.AddEtiqColisPrint(idColis, idMag, qtt, MyPoste.PosteId, 0)
           End Using
       End Sub
   End Class
