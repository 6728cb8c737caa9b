' Holds state shared across the printing programs: INI section headers and key names with public
' String variables for their values, folder paths, DLM header keys, card-order strings, and
' routines that turn deal data into a DLM file. Deals live in the public array mCards by hand,
' suit and deal number. fMakeBernasconiArray flattens one deal into aBernasconiArray, which
' fSaveToDLM then reads to encode each board. fRotateMcards rewrites one deal of mCards in place,
' and mkPBN2CRDn splits one PBN deal string into MyCrdN. These routines pass data through public
' arrays, not parameters, so a deal must be in mCards before fSaveToDLM or fMakeBernasconiArray
' runs on it.
Option Explicit On

''' <summary>
''' A constant ending in "Is" is an INI section header (bracketed) or key name. The same name
''' without "Is" is the public variable holding that key's value, so a new setting needs both.
''' Trailing comments name the programs that use each one.
''' </summary>
Module veltazo_commonIniTags
    Public iCountCallsToReadPBN As Integer                                      'All files
    ''' <summary>
    ''' Folder constants start with a backslash so they can be appended to a drive or base path;
    ''' those ending in a backslash take a file name directly.
    ''' </summary>
    Public Const sBOSfolder = "\BOS"

    Public Const sBosEventfolder = "\BOS\Events\"
    Public Const sDupSoftFolder = "\BOS\DupSoft\"
    Public Const sOtherPRGFolder = "\BOS\Other_programs\"
    Public Const sAux = "\aux_files\"

    'All files    
    'INIs
    Public Const sPrintHeaderTagsIs = "[PrintHeaderTags]"
    Public Const sFirstRowLeftIs = "FirstRowLeft"                               'All files
    Public Const sSecondRowLeftIs = "SecondRowLeft"                             'All files
    Public Const sFirstRowRightIs = "FirstRowRight"                             'All files
    Public Const sSecondRowRightIs = "SecondRowRight"                           'All files
    Public Const sFilePathIs = "FilePath"                                       'All files
    Public Const sMakeableFileIs = "MakeableFile"                               'All files
    Public Const sFileNameBodyIs = "FileNameBody"                               'All files
    Public Const sJPGfileIs = "JPGfile"                                         'All files
    Public Const sGSdllAddressIs = "GSdllAddress"                               'All files
    Public Const sAddToHeaderIs = "AddToHeader"                                 'All files
    Public sFirstRowLeft As String                                              'All files
    Public sSecondRowLeft As String                                             'All files
    Public sFirstRowRight As String                                             'All files
    Public sSecondRowRight As String                                            'All files
    Public sFilePath As String                                                  'All files
    Public sMakeableFile As String                                              'All files
    Public sFileNameBody As String                                              'All files
    Public sJPGfile As String                                                   'All files
    Public sGSdllAddress As String                                              'All files
    Public sAddToHeader As String

    'Deal data
    Public Const sDealNumberTagsIs = "[DealNumberTags]"
    Public Const sDealsGeneratedIs = "DealsGenerated"
    Public Const sFirstDealGeneratedIs = "FirstDealGenerated"                   'HandPrintPBN
    Public Const sLastDealGeneratedIs = "LastDealGenerated"                     'HandPrintPBN
    Public Const sFirstDealToPrintIs = "FirstDealToPrint"
    Public Const sLastDealToPrintIs = "LastDealToPrint"
    Public Const sPrintAmountIs = "PrintAmount"                                 'All files
    Public Const sCopyToDesktopIs = "CopyToDesktop"                             'HandPrintPBN
    Public Const sUseInternetForHelpIs = "UseInternetForHelp"                   'FrontHandPrint
    Public sDealsGenerated As String
    Public sFirstDealGenerated As String                                        'HandPrintPBN
    Public sLastDealGenerated As String                                         'HandPrintPBN
    ''' <summary>
    ''' Despite the i prefix these hold text and start empty, so code reading them must convert
    ''' before using them as numbers.
    ''' </summary>
    Public iFirstDealToPrint As String = ""
    Public iLastDealToPrint As String = ""
    Public sPrintAmount As String                                               'All files
    Public sCopyToDesktop As String                                             'HandPrintPBN
    Public sUseInternetForHelp As String                                        'FrontHandPrint

    'Main Layout settings
    Public Const sLayoutTagsIs = "[LayoutTags]"
    Public Const sLandscapeModeIs = "LandscapeMode"
    Public Const sUserSettingsIs = "UserSettings"                               'BosWordDoc
    Public Const sPrintHPpointsIs = "PrintHPpoints"                             'All files
    Public Const sPrintMakeableIs = "PrintMakeable"                             'All files
    Public Const sPrintStatisticsIs = "PrintStatistics"
    Public Const sSuitSymbolIs = "SuitSymbol"                                   'FrontHandPrint
    Public Const sCurtainDoubleSidedIs = "CurtainDoubleSided"                   'All Files
    Public Const sMaxPerPageIs = "MaxPerPage"                                   'FrontHandPrint & HandprintPBN
    Public Const sBoldCardHeadIs = "BoldCardHead"
    Public Const sFolderToDesktopIs = "FolderToDesktop"                         'HandPrintPBN
    Public Const sPrintLogoIs = "PrintLogo"
    Public sLandscapeMode As String                                             'All files
    Public sUserSettings As String
    Public sPrintHPpoints As String
    Public sPrintMakeable As String
    Public sPrintStatistics As String
    Public sSuitSymbol As String
    Public sCurtainDoubleSided As String
    Public sMaxPerPage As String
    Public sBoldCardHead As String
    Public sFolderToDesktop As String
    Public sPrintLogo As String

    'Files to save
    Public Const sHiddenTagsIs = "[HiddenTags]"
    Public Const sSaveOptimumCompareIs = "SaveOptimumCompare"
    Public Const sSaveOptimumListIs = "SaveOptimumList"
    Public Const sSaveOptimumCheckIs = "SaveOptimumCheck"
    Public Const sSaveFacitIs = "SaveFacit"
    Public Const sSaveResultsWebIs = "SaveResultsWeb"
    Public Const sSaveCurtainIs = "SaveCurtain"
    Public Const sSaveLinIs = "SaveLin"
    Public sSaveOptimumCompare As String
    Public sSaveOptimumList As String
    Public sSaveOptimumCheck As String
    Public sSaveFacit As String
    Public sSaveResultsWeb As String
    Public sSaveCurtain As String
    Public sSaveLin As String

    'Other systemstuff
    Public Const sAddEvent As String = "1"
    Public Const sAddDate As String = "2"
    Public Const sAddEventDate As String = "3"
    Public Const sAddNothing As String = "0"

    ''' <summary>
    ''' Literal Yes/No values. Under the default binary comparison, a match with text read from a
    ''' file is case-sensitive.
    ''' </summary>
    Public Const myYes As String = "Yes"
    Public Const myNo As String = "No"

    Public bBoldHeader As Boolean
    Public bBoldCards As Boolean

    Public Const sOptColor = "optColor"
    Public bHonorPointsChecked As Boolean
    Public bStatisiticsChecked As Boolean
    Public bMakeableChecked As Boolean
    Public sSelectedJPGfile As String = ""                                      'Used by KGBsAlbumCoverMaker to communicate with Programs. Must be in Aux_Files
    Public sSelectedJPGfileFolder As String = ""                                'Used by KGBsAlbumCoverMaker to communicate with Programs. Must be in Aux_Files
    Public sJPGdriveFolderFileAux As String = ""
    Public bPrintLogo As Boolean = True
    Public sFolderForKGBsProgramsWithDrive As String = ""                       'Folder
    Public Const sSuitSymbolThis As String = "0"
    Public sLandscape As String = "Yes"
    Public iMainTop As Integer = 0
    Public iMainLeft As Integer = 0
End Module

Module Module1
    'IMPORTANT: ‘Make’ structures public rather than use the form_load event 
    Public stdSize As Integer
    Public sJPGdriveFolderFileInEvent As String
    Public sDLMdriveFolderFileInEvent As String
    Public sPBNdriveFolderFileInEvent As String

    Public Const sData = "\DATA\"
    Public Const sFrBo = "From board="
    Public Const sToBo = "To board="
    Public Const sJstenFrBo = "% DuplimateFromBoard="
    Public Const sJstenToBo = "% DuplimateToBoard="
    Public Const snBotD = "Next board to duplimate="
    Public Const sPrintO = "PrintOuts="
    Public Const sDups = "Duplicates="
    Public Const sCheckS = "Checksum="
    Public Const sCryptokey = "Crypto key="
    Public Const sStatus = "Status="
    Public Const sSeal = "Status=Sealed"
    Public Const sEdit = "Status=Edit"
    Public Const sShow = "Status=Show"

    Public myRoutine As String
    ''' <summary>
    ''' Ranks from highest to lowest, so a character's position gives its rank order.
    ''' </summary>
    Public Const sCardsInOrder As String = "AKQJT98765432"
    Public Const mySuits As String = "SHDC"
    ''' <summary>
    ''' mkPBN2CRDn uses a letter's position in this string, minus one, as its hand index 0 to 3.
    ''' </summary>
    Public Const myHands As String = "NESW"
    Public Const myContract As String = "NSHDC"
    ''' <summary>
    ''' Position 1 to 13 is rank A down to 2; fMakeBernasconiArray uses this position as the card's
    ''' slot within its suit.
    ''' </summary>
    Public Const BerIndex As String = "AKQJT98765432x"
    Public Const BerIndexRev As String = "A23456789TJQKx"

    Public Const sIndiv = "[Competition ""Individuals""]"
    Public sSortedPBN As String
    ''' <summary>
    ''' Indexed by hand 0-3, suit 0-3 and deal 0-161; each entry is a string of rank characters. The
    ''' comments in fRotateMcards take hand 0 as N, 1 as E, 2 as S and 3 as W.
    ''' </summary>
    Public mCards(3, 3, 161) As String                                  'Used in fMakeBernasconiArray
    Public sDDSError(0 To 15) As String

    Public bMustwriteIniToProgramFolder As Boolean = False
    ''' <summary>
    ''' Slots 0-52; fMakeBernasconiArray clears all of them and sets slots 1-52, one per card, to
    ''' the holding hand numbered 1-4.
    ''' </summary>
    Public aBernasconiArray(52) As Integer                              'Used in fMakeBernasconiArray etc.
    ''' <summary>
    ''' Filled by mkPBN2CRDn as (hand, suit) strings after a PBN deal is split.
    ''' </summary>
    Public MyCrdN(3, 3) As String                                       'Used in fSaveToDLM and mkPBN2CRDn
    Public bCannotUseThisFile As Boolean = False
    ''' <summary>
    ''' Shared result flag; fSaveToDLM overwrites it for every board in range.
    ''' </summary>
    Public bOK As Boolean
    Public bFrmJPGisOpen As Boolean = False
    Public sMemoryJPG As String = ""
    Public sInitialDirectory As String = ""

    ''' <summary>
    ''' Writes a [DOCUMENT] header with fixed settings and a checksum, one three-line block for each
    ''' board 1 to 99, then a fixed [STARTUP] section. Returns True on success, or False after
    ''' showing a message.
    ''' </summary>
    Public Function fSaveToDLM(sDLMfile As String, iFirstDeal As Integer, iLastDeal As Integer, bdbg As Boolean) As Boolean
        'Generate DLM-file from PBN-board data fed in
        On Error GoTo L1
        fSaveToDLM = False
        Dim iTempFPtr As Integer, sTxt1 As String, iCheckSumGlobal As Integer, sTxt2 As String, sTxt3 As String, iCheckSumLocal As Integer, iCurrentDealLocal As Integer, iLetter As Integer
        Dim iSecondSeat As Integer, nextBoardToDuplimate As Integer, PrintOuts As Integer, Duplicates As Integer, dealingMethod As Integer
        Dim bernasconi As Integer, memberOfPairs As Integer, iFirstSeat As Integer
        Dim jstenFromBoard As Integer, crypto As Integer
        iCurrentDealLocal = 0 : iCheckSumGlobal = 0
        iTempFPtr = FreeFile()
        ' Output mode replaces any existing file of that name.
        FileOpen(iTempFPtr, sDLMfile, OpenMode.Output, OpenAccess.Default)    'Not append or input!


        PrintLine(iTempFPtr, "[DOCUMENT]")
        PrintLine(iTempFPtr, "Headline=From VELTAZO's FrontHandPrint and HandPrintPBN")
        jstenFromBoard = 1
        nextBoardToDuplimate = 1
        PrintOuts = 0
        dealingMethod = 1
        bernasconi = 0
        Duplicates = 0
        crypto = 0
        ' The fixed values contribute four 1s, which cancel, so the checksum equals iFirstDeal Xor
        ' iLastDeal. Boards 1 to 16 give 1 Xor 16 = 17, written "17"; boards 3 to 7 give 3 Xor 7 =
        ' 4, padded to "04".
        iCheckSumGlobal = 1 Xor jstenFromBoard Xor iFirstDeal Xor iLastDeal Xor nextBoardToDuplimate Xor Duplicates Xor dealingMethod Xor PrintOuts Xor crypto
        sTxt3 = iCheckSumGlobal.ToString            'Write checksum
        If sTxt3.Length = 1 Then sTxt3 = "0" & sTxt3
        ' jstenFromBoard is set to 1 above, so Status=Show is the line written; the other branches
        ' map 0 to Sealed and 2 to Edit.
        If jstenFromBoard = 0 Then
            PrintLine(iTempFPtr, sSeal)
        ElseIf jstenFromBoard = 1 Then
            PrintLine(iTempFPtr, sShow)
        ElseIf jstenFromBoard = 2 Then
            PrintLine(iTempFPtr, sEdit)
        End If
        PrintLine(iTempFPtr, sDups & Duplicates.ToString)
        sTxt2 = iFirstDeal.ToString
        ' Board numbers are padded to two digits, e.g. "From board=05".
        If sTxt2.Length = 1 Then sTxt2 = "0" & sTxt2
        PrintLine(iTempFPtr, sFrBo & sTxt2)
        sTxt2 = iLastDeal.ToString
        If sTxt2.Length = 1 Then sTxt2 = "0" & sTxt2
        PrintLine(iTempFPtr, sToBo & sTxt2)
        PrintLine(iTempFPtr, "Dealing method=" & dealingMethod.ToString)
        PrintLine(iTempFPtr, snBotD & nextBoardToDuplimate.ToString)
        PrintLine(iTempFPtr, sPrintO & PrintOuts.ToString)

        PrintLine(iTempFPtr, sCryptokey & crypto.ToString)
        PrintLine(iTempFPtr, sCheckS & sTxt3)

        'Write filedata
        For iCurrentDealNumber = 1 To 99
            If iCurrentDealNumber <= 9 Then sTxt1 = "0" & iCurrentDealNumber.ToString Else sTxt1 = iCurrentDealNumber.ToString
            ' A board outside the range gets a fixed placeholder hand string with checksum 14 Xor
            ' board number. Board 20 gives 14 Xor 20 = 26, written "026".
            If iCurrentDealNumber < iFirstDeal Or iCurrentDealNumber > iLastDeal Then
                PrintLine(iTempFPtr, "Duplicates " & sTxt1 & "=0")
                PrintLine(iTempFPtr, "Property " & sTxt1 & "=1")
                sTxt3 = (14 Xor iCurrentDealNumber).ToString
                ' In this single-line If, a one-digit value gets "00" and a two-digit value gets
                ' "0", so every checksum is three digits.
                If sTxt3.Length = 1 Then sTxt3 = "00" & sTxt3 Else If sTxt3.Length = 2 Then sTxt3 = "0" & sTxt3
                PrintLine(iTempFPtr, "Board " & sTxt1 & "=aaaaaabffffffkkkkkklpppppp" & sTxt3)
            Else
                ' mCards must already hold this board at index iCurrentDealNumber. On failure the
                ' jump to L1 closes the partly written file and returns False.
                bOK = fMakeBernasconiArray(iCurrentDealNumber, True)
                If Not bOK Then GoTo L1
                sTxt2 = ""
                iCheckSumLocal = iCurrentDealNumber
                ' Cards are taken in pairs in Bernasconi order (1-2, 3-4 ... 51-52), giving 26
                ' letters. Each pair of holders maps to one of 16 letters from "a":
                ' 4*(first-1)+(second-1). First card with hand 3 and second with hand 2 gives
                ' 4*2+1 = 9, so "j".
                For bernasconi = 1 To 26
                    iFirstSeat = aBernasconiArray((2 * bernasconi) - 1)
                    iSecondSeat = aBernasconiArray(2 * bernasconi)
                    iLetter = 4 * (iFirstSeat - 1) + (iSecondSeat - 1) + Asc("a")
                    ' The checksum starts at the board number and XORs in each letter's code.
                    ' Codes 97-112 and boards up to 99 are all below 128, so the result stays
                    ' below 128 and fits three digits.
                    iCheckSumLocal = iCheckSumLocal Xor iLetter
                    sTxt2 = sTxt2 & Chr(iLetter)
                Next
                sTxt3 = iCheckSumLocal.ToString
                If sTxt3.Length = 1 Then sTxt3 = "00" & sTxt3 Else If sTxt3.Length = 2 Then sTxt3 = "0" & sTxt3
                PrintLine(iTempFPtr, "Duplicates " & sTxt1 & "=0")
                PrintLine(iTempFPtr, "Property " & sTxt1 & "=1")
                PrintLine(iTempFPtr, "Board " & sTxt1 & "=" & sTxt2 & sTxt3)
            End If
        Next
        PrintLine(iTempFPtr, "[STARTUP]")
        PrintLine(iTempFPtr, "Statistics=Yes")
        PrintLine(iTempFPtr, "SuppressDeals=No")
        PrintLine(iTempFPtr, "Add filename=Yes")
        PrintLine(iTempFPtr, "Makeable=1")
        PrintLine(iTempFPtr, "Reversed=0")
        PrintLine(iTempFPtr, "All copies=1")
        PrintLine(iTempFPtr, "Auto board=0")

        FileClose(iTempFPtr)
        Return (True)
' Reached on any runtime error or a failed fMakeBernasconiArray. fSaveToDLM is still False here,
' so the function returns False.
L1:
        FileClose(iTempFPtr)
        MsgBox("Error in fSaveToDLM")
        Return (fSaveToDLM)
    End Function

    ''' <summary>
    ''' Sets the slot at (rank position in BerIndex) + 13*suit to hand index + 1, so suits 0-3 fill
    ''' slots 1-13, 14-26, 27-39 and 40-52. A king in suit 1 held by hand 1 gives InStr 2, slot 2+13
    ''' = 15, set to 2.
    ''' </summary>
    Public Function fMakeBernasconiArray(iCurrentDealLocal As Integer, bdbg As Boolean) As Boolean
        'Make array for Bernasconi-checksum from mcards
        On Error GoTo L0
        fMakeBernasconiArray = False
        Dim iHand As Integer, iSuit As Integer, iLengde As Integer, iBerIndex As Integer, sCard As String
        ' Clearing first stops holders from an earlier deal staying in slots for cards missing
        ' from this one; such slots read 0.
        For bernasconi = 0 To 52
            aBernasconiArray(bernasconi) = 0
        Next
        For iHand = 0 To 3
            For iSuit = 0 To 3
                iLengde = Len(mCards(iHand, iSuit, iCurrentDealLocal))
                ' An empty suit string (a void) is skipped.
                If iLengde >= 1 Then
                    For cardindeck = 0 To iLengde - 1
                        sCard = mCards(iHand, iSuit, iCurrentDealLocal).Substring(cardindeck, 1)
                        ' InStr is 1-based, so A gives 1 and 2 gives 13.
                        iBerIndex = InStr(BerIndex, sCard)
                        aBernasconiArray(iBerIndex + (13 * iSuit)) = iHand + 1
                    Next
                End If
            Next
        Next
        Return (True)
L0:
        ' Errors such as an index outside 0-52 land here; the function shows a message and returns
        ' False.
        MsgBox("Error in fMakeBernasconiArray")
        Return (fMakeBernasconiArray)
    End Function

    ''' <summary>
    ''' Rotates one deal by board number Mod 4, as the inline comments show. Remainder 1 moves W to
    ''' N, N to E, E to S and S to W. Remainder 2 swaps opposite hands, remainder 3 moves each hand
    ''' one seat the other way, and 0 leaves the deal unchanged. Board 6 gives remainder 2, so N and
    ''' S exchange and E and W exchange.
    ''' </summary>
    Public Function fRotateMcards(iDealNumberL As Integer) As Boolean
        'If deal iDealNumber is played by others then change western hand to north hand by rotating 90,180 or 270 degrees
        Dim iHand As Integer, iSuit As Integer, sTempMcards(3, 3) As String, sTempMcardsArray(3) As String, iIndex As Integer
        fRotateMcards = False
        On Error GoTo L0
        ' The rotation runs on a copy, with a one-suit temporary for each cycle, so no hand is
        ' overwritten before it is read; all 16 entries are then written back.
        For iHand = 0 To 3
            For iSuit = 0 To 3
                sTempMcards(iHand, iSuit) = mCards(iHand, iSuit, iDealNumberL)
            Next
        Next
        If iDealNumberL Mod 4 <> 0 Then
            If iDealNumberL Mod 4 = 1 Then      'Clockwise all suits
                For iIndex = 0 To 3
                    sTempMcardsArray(iIndex) = sTempMcards(0, iIndex)           'N
                    sTempMcards(0, iIndex) = sTempMcards(3, iIndex)             'W   -> N
                    sTempMcards(3, iIndex) = sTempMcards(2, iIndex)             'S   -> W
                    sTempMcards(2, iIndex) = sTempMcards(1, iIndex)             'E   -> S
                    sTempMcards(1, iIndex) = sTempMcardsArray(iIndex)           'N   -> E
                Next
            ElseIf iDealNumberL Mod 4 = 2 Then  '180 degrees turn
                For iIndex = 0 To 3
                    sTempMcardsArray(iIndex) = sTempMcards(1, iIndex)           'E
                    sTempMcards(1, iIndex) = sTempMcards(3, iIndex)             'W    -> E
                    sTempMcards(3, iIndex) = sTempMcardsArray(iIndex)           'E    -> W
                    sTempMcardsArray(iIndex) = sTempMcards(0, iIndex)           'N
                    sTempMcards(0, iIndex) = sTempMcards(2, iIndex)             'S    -> N
                    sTempMcards(2, iIndex) = sTempMcardsArray(iIndex)           'N    -> S
                Next
            ElseIf iDealNumberL Mod 4 = 3 Then  'Counterclockwise all suits
                For iIndex = 0 To 3
                    sTempMcardsArray(iIndex) = sTempMcards(0, iIndex)            'N
                    sTempMcards(0, iIndex) = sTempMcards(1, iIndex)             'E   -> N
                    sTempMcards(1, iIndex) = sTempMcards(2, iIndex)             'S   -> E
                    sTempMcards(2, iIndex) = sTempMcards(3, iIndex)             'W   -> S
                    sTempMcards(3, iIndex) = sTempMcardsArray(iIndex)           'N   -> W
                Next
            End If
        End If
        For iHand = 0 To 3
            For iSuit = 0 To 3
                mCards(iHand, iSuit, iDealNumberL) = sTempMcards(iHand, iSuit)
            Next
        Next
        Return (True)
L0:
        MsgBox("Error in fRotateMcards")
        Return (fRotateMcards)
    End Function

    ''' <summary>
    ''' Parses one PBN deal string "X:hand hand hand hand", where X is the first hand's letter and
    ''' each hand is four dot-separated suits. Listed hand k goes to MyCrdN((k + position of X) Mod
    ''' 4). Returns True, or False on any error without a message. The ByRef argument is not
    ''' changed.
    ''' </summary>
    Public Function mkPBN2CRDn(ByRef sPBNdealLOCAL As String) As Boolean
        mkPBN2CRDn = False
        On Error GoTo L0
        Dim sFirstHand As String, sHandsForReorganizing() As String, sCardsInHand() As String
        Dim iHand As Integer, i As Integer, iPLayerToSpilt As Integer

        For iHand = 0 To 3
            For i = 0 To 3
                MyCrdN(iHand, i) = ""
            Next
        Next
        ' 69 = 2 prefix characters + 52 cards + 12 dots + 3 spaces. Any other length only shows a
        ' message, and parsing still goes ahead.
        If Len(sPBNdealLOCAL) <> 69 Then
            MsgBox("wrong length " & Len(sPBNdealLOCAL).ToString & "<-->" & sPBNdealLOCAL & "<--")
        End If

        Dim sHandsPart As String = Mid(sPBNdealLOCAL, 3)
        sFirstHand = Left(sPBNdealLOCAL, 1)
        ' "E" gives 1. A letter not in myHands gives -1; VB's Mod then yields -1 for the first
        ' hand, an index error that ends at L0 with False.
        iPLayerToSpilt = -1 + InStr(myHands, sFirstHand)
        sHandsForReorganizing = Split(sHandsPart, " ")
        For iHand = 0 To 3
            sCardsInHand = Split(sHandsForReorganizing(iHand), ".")
            For i = 0 To 3
                ' With "E:" the listed hands go to 1, 2, 3 and (3+1) Mod 4 = 0, i.e. E, S, W, N.
                ' Adjacent dots give an empty string for a void suit.
                MyCrdN((iHand + iPLayerToSpilt) Mod 4, i) = sCardsInHand(i)
            Next
        Next
        Return (True)
L0:
        Return (mkPBN2CRDn)
    End Function

End Module

''' <summary>
''' Laid out for passing to unmanaged code: the marshaller copies Deal as a fixed inline block of 16
''' integers. The array is not allocated here, so callers create it before the structure is
''' marshalled.
''' </summary>
Public Structure TableDeal
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> Public Deal(,) As Integer
End Structure

''' <summary>
''' As with TableDeal, Results is marshalled as a fixed inline block of 20 integers, and the caller
''' allocates the array.
''' </summary>
Public Structure TableResults
    <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=20)> Public Results() As Integer
End Structure
