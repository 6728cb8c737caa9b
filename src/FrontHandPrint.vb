' A Windows Forms front end that collects print settings for a PBN deal file and passes them to a
' separate print program through PrintPBNdata.ini. Form1_Load builds every group box in code,
' takes event values from the command line or waits for the Load PBN button, and then restores
' earlier settings from an ini file. fLoadPBN reads the deals into sPBNdeals, cleans the file and
' copies it into the event's DATA folder, and writes a DLM file when there is none. subMakePdf
' copies the controls into shared fields, writes the ini twice, builds the makeable KBL file
' through DDSCOMWrapper when needed, and starts the print program. Controls are found by their
' index in Me.Controls and in each group, so those indexes depend on the order in which the fMk
' functions add them.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports DDS102_HelpClass

Public Class FrontHandPrint
    ''' <summary>
    ''' Integer copy of the current deal's 4×4 hand-by-suit card masks. fGenerateMakeable fills it
    ''' from fMakePBNtoArray's UShort table and hands it to DDSCOMWrapper.
    ''' </summary>
    Dim deal(3, 3) As Integer

    ''' <summary>
    ''' With these MarshalAs attributes the arrays marshal as fixed inline blocks of 16 and 20
    ''' Integers. Those are the element counts of a 4×4 table like deal and a 5×4 table like
    ''' myMakeableResult.
    ''' </summary>
    Public Structure TableDeal
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public Deal(,) As Integer
    End Structure
    Public Structure TableResults
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Public Results() As Integer
    End Structure

    ''' <summary>
    ''' Command-line parts filled by splitBOScommandParameters: 0 the fixed program tag, 1 the
    ''' event, 2 the session, 3 the base folder, 4 the DATA folder, 5 the file body such as Club#1,
    ''' 6 the DUMP folder, and 7 the base folder without its last part.
    ''' </summary>
    Public params(7) As String
    ''' <summary>
    ''' iButtonAmount is the last row index of the size table, where row 0 holds headings. iMaxdeals
    ''' is the largest deal count a file may have and also the line count of a KBL file. iMKBL is
    ''' the last index of a KBL line's 62 pieces. sHand is the hand order that fMakePBNtoArray
    ''' rotates into.
    ''' </summary>
    Public Const iButtonAmount As Integer = 18, iMaxdeals As Integer = 160, iMKBL As Integer = 61, sHand As String = "NESW"
    ''' <summary>
    ''' bDoItOnce limits the Activated work to one run. sCardSymbolFolder is aux_files beside the
    ''' executable, where fMkFramePrintingOptions loads its suit-symbol bitmaps.
    ''' </summary>
    Public bDoItOnce As Boolean = False, bHasCommandstring As Boolean = False, sCardSymbolFolder As String
    Public Const sFRT As String = "FrontKGBhandPrint", sPrintIniName As String = "PrintPBNdata.ini", sHPexe As String = "HandprintPBN.exe", sJPGexe As String = "HandprintJPG.exe"

    ''' <summary>
    ''' sMakeableOne is the template for one KBL line and is rewritten for each deal.
    ''' sMakeableOneNoData keeps '?' in its value cells and fills the lines for deal numbers without
    ''' data. sMakeableAll is indexed (piece, deal) and is sized in fGenerateMakeable.
    ''' </summary>
    Public sSelectedPBNfile As String,
        sSelectedHTMfile As String,
        sSelectedKBLfile As String,
        sEventName As String = "",
        sMakeableOne(iMKBL) As String, sMakeableOneNoData(iMKBL) As String, sMakeableAll(,) As String,
        iPBNdealsInFile As Integer,
        sDealsPerPageInfoToHandPrint As String
    ''' <summary>
    ''' Command-line keys. splitBOScommandParameters matches them without regard to case.
    ''' </summary>
    Public Const sOPT As String = "Option=",
        sEVE As String = "Event=",
        sSES As String = "Session=",
        sBOS As String = "BOS="
    ''' <summary>
    ''' Paths shared by all methods. sDataDrive holds two characters such as D:. The DATA, DUMP and
    ''' command-line folder paths built from it end with a backslash.
    ''' </summary>
    Public sAppDrive As String = "",
        sDataDrive As String = "",
        sDirectory As String = "",
        sDataFolder As String = "",
        sDumpFolder As String = "",
        sAuxFilesFolder As String = "",
        sFolderForKGBsPrograms As String = "",
        sDDsolverDLLwithFolderAndDrive As String = "",
        sKBLdriveFolderFileInEvent As String = "",
        sPBNdriveFolderFileInEvent As String = "",
        sPBNdriveFolderFileInEventBU As String = "",
        sDriveBosDirEventData As String = "",
        sDriveBosDirEventDump As String = "",
        sBosFileNameBody As String = "",
        sSession As String = "#1",
        sDriveBosDir As String = "",
        sBOSdrive As String = "",
        sEventWhole As String = ""
    ''' <summary>
    ''' iIndexToDealsPerPage is the chosen size row from 1 to 18, and 0 while none is chosen.
    ''' iSuitSymbol is the chosen suit-symbol radio from 1 to 3, and 0 while none is chosen.
    ''' bWaitForDate stays True until the date picker reports a change.
    ''' </summary>
    Public iIndexToDealsPerPage As Integer = 0,
        iMaxPerPage As Integer = 24,
        iSuitSymbol As Integer = 0,
        sDate As String,
        sPath As String,
        sPBNdeals() As String,
        bWaitForDate As Boolean = True,
        bMakeableExists As Boolean,
        bGeneratingMakeable As Boolean

    ''' <summary>
    ''' Label texts for the form. The three sButton arrays share row indexes: for row r, sButtonName
    ''' holds the size, sButtonExplanation the deals per page and sButtonAspect the orientation.
    ''' </summary>
    Public sButtonName(iButtonAmount), sButtonExplanation(iButtonAmount), sButtonAspect(iButtonAmount), sHeaderTexts(11), sPrintingOptions(10), sDealsToPrint(4), sPrintExtra(5) As String

    ''' <summary>
    ''' Group boxes kept as fields and filled by the fMk functions. Form1_Load's calls add them to
    ''' Me.Controls as indexes 4 to 8 in the order sizes, headers, deals, printing options, extra
    ''' printing.
    ''' </summary>
    Public grSizeSelection As New GroupBox,
        grPrintingOptions As New GroupBox,
        grHeaderText As New GroupBox,
        grPrintExtra As New GroupBox,
        grDealsToPrint As New GroupBox

    ''' <summary>
    ''' bIsBOS is set when the form starts from a command line and the expected PBN file exists.
    ''' </summary>
    Public bOK As Boolean, bIsBOS As Boolean = False
    ''' <summary>
    ''' iValue and sCard are the rank table built by fInitializeForCards: indexes 2 to 14 hold a
    ''' card character and its bit value. The rows of sWeekDays follow DayOfWeek, with 0 for Sunday.
    ''' Its columns hold the Finnish, Swedish and English names.
    ''' </summary>
    Public iValue(16) As Integer, sCard(15) As String, sWeekDays(7, 2) As String
    ''' <summary>
    ''' Reused by every fMakePBNtoArray call, which returns it. TableDealForWrapper holds that
    ''' result for the current deal in fGenerateMakeable.
    ''' </summary>
    Public InternalTableDeal As modelddTableDeal
    Public TableDealForWrapper As modelddTableDeal

    ''' <summary>
    ''' deal(hand, suit) holds one UShort per hand and suit, the sum of the bits of the cards held.
    ''' Hands run N, E, S, W and suits run in PBN order.
    ''' </summary>
    Public Structure modelddTableDeal
        Public deal(,) As UShort
    End Structure
    Public Structure modelddTableResults
        Public result(,) As Short
    End Structure

    Public Function f_ShowsMyControlNumbers() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Its body runs only once, because of bDoItOnce. Activated fires after Load, so the defaults
    ''' set here replace the extra-print check states that fReadKludgeINI copied from the ini.
    ''' </summary>
    Private Sub FrontHandPrint_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        If bDoItOnce = False Then
            Dim oProgress As ProgressBar, olbl As Label
            ' Index 0 is the progress bar and index 3 the info label, in the order
            ' fMkFrameCommandButtons adds them.
            oProgress = Me.Controls(0)
            olbl = Me.Controls(3)
            oProgress.Visible = False
            olbl.Visible = False
            bDoItOnce = True
            Dim oCheckbox As CheckBox
            ' Group 8 holds the extra-print boxes. Children 4 to 7 are the honor points,
            ' statistics, logo and makeable check boxes.
            oCheckbox = Me.Controls(8).Controls(4)
            oCheckbox.Checked = True
            oCheckbox.Enabled = True
            oCheckbox = Me.Controls(8).Controls(5)
            oCheckbox.Checked = False
            oCheckbox.Enabled = True
            oCheckbox = Me.Controls(8).Controls(6)
            oCheckbox.Checked = True
            oCheckbox.Enabled = True
            ' The makeable box is left checked and disabled, so the user cannot clear it and
            ' subMakePdf reads it as checked.
            oCheckbox = Me.Controls(8).Controls(7)
            oCheckbox.Checked = True
            oCheckbox.Enabled = False
            Refresh()
        End If

    End Sub
    Private Sub FrontHandPrint_Deactivate(sender As Object, e As EventArgs) Handles MyBase.Deactivate
    End Sub

    ''' <summary>
    ''' Fixes the order of the start-up work. The label tables come first, because the frame
    ''' builders read them, then the frames, then the rank and makeable templates, then the standard
    ''' folders. After that comes the command-line or manual path, and last the ini restore, which
    ''' writes into controls that must already exist.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        On Error GoTo 0
        Dim sCmd As String = "", sApp As String, ofnt As Font, bLDbg As Boolean = False, bSubDbg As Boolean = False, oButton As Button
        ' Counts fLoadPBN calls for its debug output.
        iCountCallsToReadPBN = 0
        Debug.WriteLineIf(1 = 1, "")

        ' The suit-symbol bitmaps are read from aux_files beside the executable, not from the
        ' standard folders created later.
        sCardSymbolFolder = Path.Combine(My.Application.Info.DirectoryPath, "aux_files") & Path.DirectorySeparatorChar
        sApp = Application.ExecutablePath
        ' The first two characters, such as C:.
        sAppDrive = sApp.Substring(0, 2)
        sCmd = Command()
        ' Fills the solver error texts that fGenerateMakeable uses in its debug output.
        bOK = fSetDDSerrorCodes()
        ' The message shows the executable's file time in the sortable "s" pattern.
        Dim mydate As Date = FileDateTime(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".exe")
        Dim siOtherText As String = "FrontHandPrint program was compiled " & mydate.ToString("s", CultureInfo.CreateSpecificCulture("en-US"))
        ' A command text under six characters gets the front-end note; a longer one is echoed back
        ' to the user.
        If Len(sCmd) < 6 Then
            MsgBox(siOtherText & vbNewLine & vbNewLine & "Note: This is a real frontend. It only writes data to" &
                   vbNewLine & "an ini-file. You can then starts HandPrintPBN to do the" & vbNewLine & "job. Just click on the 'makePDF' button. It is also" & vbNewLine & "possible to write the PrintPBNdata.ini manually " & vbNewLine & "and then start HandprintPBN by doubleclicking, but this" & vbNewLine & "will only generate postscript files, due to some error in" & vbNewLine &
                   "the HandPrintPBN program.", vbInformation, "Information about this program")
        Else
            MsgBox(siOtherText &
                   vbNewLine & vbNewLine & "Obviously started from BOS with " & vbNewLine & "parameters:" & vbNewLine & sCmd, vbInformation, "Information about this program")
        End If
        MsgBox(siOtherText & vbNewLine & vbNewLine & "Another point to remember is that DD-solver needs some" &
               vbNewLine & "files that are in folder 'Other_Programs', thus standard" & vbNewLine & "debugging will crash the program." & vbNewLine & vbNewLine & vbNewLine & "This message is just a remainder for the lazy programmer." & vbNewLine & "The files are obviously 'Interop.*.dll' files." & vbNewLine & vbNewLine & "Program must be compiled as 32 bit (X86). DDS seems to be" & vbNewLine & "32 bit and it cannot be mixed with 64bit program." & vbNewLine & vbNewLine & "Progress bar stops during DDS running. Just wait! " & vbNewLine & vbNewLine & "",
               vbInformation,
               "Information about debugging and other issues")
        ' Default code for row 14 (24 deals, landscape). fPlaceDataButtonsFirstGroup checks that
        ' row at start-up.
        sDealsPerPageInfoToHandPrint = "24L"
        Debug.WriteLineIf(bLDbg, "startup 1 info")
        ' Keep these calls in this order. Each fMk function adds one container to Me.Controls, and
        ' code elsewhere finds controls by those indexes.
        bOK = fSetDataForRadioButtons(bSubDbg)
        Debug.WriteLineIf(bLDbg, bOK.ToString + " for exceptions fSetDataForRadioButtons: ")
        bOK = fMkFrameCommandButtons(bSubDbg)
        Debug.WriteLineIf(bLDbg, bOK.ToString + " for exceptions fMkFrameCommandButtons: ")
        bOK = fMkFrameSizes(bSubDbg)
        Debug.WriteLineIf(bLDbg, bOK.ToString + " for exceptions fMkFrameSizes: ")
        bOK = fMkFrameHeaders(bSubDbg)
        Debug.WriteLineIf(bLDbg, bOK.ToString + " for exceptions fMkFrameHeaders: ")
        bOK = fMkFrameSelectDealsToPrint(bSubDbg)
        Debug.WriteLineIf(bLDbg, bOK.ToString + " for exceptions fMkFrameSelectDealsToPrint: ")
        bOK = fMkFramePrintingOptions(bSubDbg)
        Debug.WriteLineIf(bLDbg, bOK.ToString + " for exceptions fMkFramePrintingOptions: ")
        bOK = fMkFrameDoAlsoPrint(bSubDbg)
        Debug.WriteLineIf(bLDbg, bOK.ToString + " for exceptions fMkFrameDoAlsoPrint: ")
        bOK = fShowControls(bSubDbg)
        Debug.WriteLineIf(bLDbg, bOK.ToString + " for exceptions fShowControls: ")
        ' fMakePBNtoArray needs the rank table this call builds.
        bOK = fInitializeForCards(bSubDbg)
        Debug.WriteLineIf(bLDbg, bOK.ToString + " for exceptions fInitializeForCards: ")
        bOK = fInitializeForMakeable(bSubDbg)
        Debug.WriteLineIf(bLDbg, bOK.ToString + " for exceptions fInitializeForMakeable ")

        ' sDataDrive is still empty at this point, so the standard folders are made on the
        ' executable's drive. This call also sets sAuxFilesFolder and the path of the aux logo.
        bOK = fCreateStandardBOSfolders(bSubDbg)
        Debug.WriteLineIf(bLDbg, bOK.ToString + " for exceptions fCreateStandardBOSfolders ")
        ' Index 1 is the Load PBN button.
        oButton = Me.Controls(1)

        Debug.WriteLineIf(bSubDbg, "after object definition")

        ' Any command text means the form was started with Event=, Session= and BOS= values.
        If Len(sCmd) <> 0 Then
            bHasCommandstring = True
            Debug.WriteLineIf(bLDbg, sCmd + "Started from BOS")
            ' A bad command line closes the form at once.
            bOK = splitBOScommandParameters(sCmd)
            If Not bOK Then Me.Close() : Exit Sub
            ' The drive of the event DATA folder, for example D: from D:\BOS\Events\Club\data\.
            sDataDrive = sDriveBosDirEventData.Substring(0, 2)
            Debug.WriteLine("in scommandlen>0 sDataDrive: " + sDataDrive + "<--")
            bOK = fMakeDataFolders(0 = 1)
            ' The expected files share the body event plus session, for example Club#1.pbn,
            ' Club#1.jpg, Club#1.kbl and Club#1.htm.
            sSelectedPBNfile = sDriveBosDirEventData & sEventName & sSession & ".pbn"
            sSelectedJPGfile = sDriveBosDirEventData & sEventName & sSession & ".jpg"
            sSelectedKBLfile = sDriveBosDirEventData & sEventName & sSession & ".kbl"
            sSelectedHTMfile = sDriveBosDirEventData & sEventName & sSession & ".htm"
            ' When the PBN is present, the Load button is hidden and the Make pdf button is shown.
            If File.Exists(sSelectedPBNfile) Then
                bIsBOS = True
                oButton.Visible = False
                oButton.Enabled = False
                oButton = Me.Controls(2)
                oButton.Enabled = True
                oButton.Visible = True
                oButton.Focus()
                ' Creates the event, DATA and DUMP folders on sDataDrive and points the event JPG
                ' path into DATA.
                bOK = fAddEventFolders()
                sKBLdriveFolderFileInEvent = sSelectedKBLfile
                sJPGdriveFolderFileInEvent = sSelectedJPGfile
                ' A missing event JPG is taken from the aux logo; an existing one is shown.
                If Not File.Exists(sJPGdriveFolderFileInEvent) Then
                    bOK = fChangeAndCopyJPG(0 = 1)
                Else
                    bOK = fShowDefaultJPG(0 = 1)
                End If
                Debug.WriteLineIf(bLDbg, "before renamepbnhtml")
                ' Renames the lone PBN and HTM in the data and event folders to the expected names
                ' before the load.
                bOK = fRenamePBNHTML(0 = 1)
                oButton = Me.Controls(2)
                ' Make pdf stays disabled until fLoadPBN enables it.
                oButton.Enabled = False
                ' Names the caller for the debug line that fLoadPBN writes.
                myRoutine = "form1_Load"
                ' Loads sSelectedPBNfile without showing the file dialog.
                bOK = fLoadPBN(0 = 1, 0 = 1)
            Else
                ' Without the PBN the form closes after this message.
                MsgBox("There is no pbn file!" & vbNewLine &
                       sSelectedPBNfile & vbNewLine & vbNewLine & "Generate one with BigDeal if you need a random file" & vbNewLine & "or use Batchconverter or PBNdealselect. " & vbNewLine & vbNewLine & "Or click on button load PBN." & vbNewLine & "BUT THEN DLM & PBN ARE NOT CONGRUENT!!!!", vbCritical, "Exiting")
                Me.Close()
            End If
        Else
            bHasCommandstring = False
        End If

        Debug.WriteLineIf(bLDbg, "before fReadKludgeINI: " + bOK.ToString)
        ' Runs after the PBN handling above, so the JPGfile path from the ini, and the
        ' MakeableFile path from an ini in the event's DATA folder, replace the ones set there.
        ' It needs sAuxFilesFolder, which fCreateStandardBOSfolders set earlier in this method.
        bOK = fReadKludgeINI(0 = 1)
        Debug.WriteLineIf(bLDbg, "after fReadKludgeINI: " + bOK.ToString)
        Debug.WriteLineIf(0 = 1, "------read from ini start---------------------")
        Debug.WriteLineIf(0 = 1, "sselectedPBNfile: " + sSelectedPBNfile)
        Debug.WriteLineIf(0 = 1, "sPBNfile: " + sPBNdriveFolderFileInEvent)
        Debug.WriteLineIf(0 = 1, "sEventName: " + sEventName)
        Debug.WriteLineIf(0 = 1, "sSelectedJPGfile: " + sSelectedJPGfile)
        Debug.WriteLineIf(0 = 1, "sJPGdriveFolderFileInEvent: " + sJPGdriveFolderFileInEvent)
        Debug.WriteLineIf(0 = 1, "sKBLdriveFolderFile: " + sKBLdriveFolderFileInEvent)
        Debug.WriteLineIf(0 = 1, "sLeftUpper: " + sFirstRowLeft)
        Debug.WriteLineIf(0 = 1, "sLeftLower: " + sSecondRowLeft)
        Debug.WriteLineIf(0 = 1, "sRightUpper: " + sFirstRowRight)
        Debug.WriteLineIf(0 = 1, "sRightLower: " + sSecondRowRight)
        Debug.WriteLineIf(0 = 1, "iFirstdeal: " + iFirstDealToPrint.ToString)
        Debug.WriteLineIf(0 = 1, "iLastdeal: " + iLastDealToPrint.ToString)
        Debug.WriteLineIf(0 = 1, "iIndexToDealsPerPage: " & iIndexToDealsPerPage)
        Debug.WriteLineIf(0 = 1, "iSuitSymbol: " + iSuitSymbol.ToString)
        Debug.WriteLineIf(0 = 1, "bBoldHeader: " + bBoldHeader.ToString)
        Debug.WriteLineIf(0 = 1, "bBoldCards: " + bBoldCards.ToString)
        Debug.WriteLineIf(0 = 1, "bMakeableChecked: " + bMakeableChecked.ToString)
        Debug.WriteLineIf(0 = 1, "bHonorPointsChecked: " + bHonorPointsChecked.ToString)
        Debug.WriteLineIf(0 = 1, "bStatisiticsChecked: " + bStatisiticsChecked.ToString)
        Debug.WriteLineIf(0 = 1, "bMakeableChecked: " + bMakeableChecked.ToString)
        Debug.WriteLineIf(0 = 1, "------read from ini end---------------------")
        Debug.WriteLineIf(bLDbg, "this is Load 01")
        ' Sets up the JPG button, child 8 of the header group, with a hint. It is then disabled
        ' until fLoadPBN enables it.
        ofnt = New Font("Arial Black", 10)
        oButton = Me.Controls(5).Controls(8)
        oButton.Enabled = True
        Debug.WriteLineIf(bLDbg, "this is Load 02")
        oButton.Text = "JPG selection is enabled when PBN is loaded"
        Debug.WriteLineIf(bLDbg, "this is Load 03")
        oButton.TextAlign = ContentAlignment.MiddleLeft
        oButton.Width = 490
        Debug.WriteLineIf(bLDbg, "this is Load 04")
        oButton.Font = ofnt
        Debug.WriteLineIf(bLDbg, "this is Load 05")
        Debug.WriteLineIf(bLDbg, "this is Load 06")
        Debug.WriteLineIf(bLDbg, "this is Load 07")
        Refresh()
        oButton.Enabled = False
        Debug.WriteLineIf(bLDbg, "this is Load 08")
        ' Final window size. fLoadPBN adds 50 pixels for the info label, and subMakePdf removes
        ' them after solving.
        Me.Height = 540
        Me.Width = 895
        Debug.WriteLineIf(1 = 1, "Form1_load run to end successfully")
    End Sub
    ''' <summary>
    ''' Click handler of Load PBN; it calls fLoadPBN with the file dialog.
    ''' </summary>
    Private Sub subLoadPBN(sender As Object, e As EventArgs)
        bOK = fLoadPBN(1 = 1, 0 = 1)
        myRoutine = "subloadPBN"
    End Sub
    ''' <summary>
    ''' Reads the chosen PBN and makes sure a copy sits at the event's standard DATA path. It stores
    ''' each deal string in sPBNdeals by its place in the file and pads the table to 99 with filler
    ''' deals. It writes a DLM file when none exists. It returns True only when all six step flags
    ''' stay True. Otherwise the closing message names the failed step, and any runtime error jumps
    ''' to L0.
    ''' </summary>
    Private Function fLoadPBN(bAskForPBNfileName As Boolean, bDbg As Boolean) As Boolean
        Dim LDbg As Boolean = bDbg
        Dim iPLoc, iLoc, iLen, iDealsRead, iWrite As Integer, sOnlyFile, sPBNstm, sLayer As String,
            sMem As String, bTrimmed As Boolean
        Dim b1 As Boolean = True, b2 As Boolean = True, b3 As Boolean = True, b4 As Boolean = True, b5 As Boolean = True, b6 As Boolean = True
        ' sSearchE finds a deal tag whose text begins with N:, sSearchA finds any deal tag, and
        ' sSearchL finds a deal tag with empty text.
        Dim sSearchE As String = "[Deal ""N:", sSearchA As String = "[Deal """, sSearchL As String = "[Deal """"]"
        Dim oButton As Button, fl As FileStream, br As BinaryReader
        On Error GoTo L0
        Debug.WriteLineIf(LDbg, "called from: " + myRoutine)
        Debug.WriteLineIf(LDbg, "first time sPBNdriveFolderFileInEvent: " + sPBNdriveFolderFileInEvent)
        fLoadPBN = False
        iCountCallsToReadPBN += 1
        ' Starting folder for the dialog; it is updated after each pick.
        If sInitialDirectory = "" Then sInitialDirectory = "C:\"
        If bAskForPBNfileName Then
            ' The dialog lists .pbn files first and starts in the folder of the last pick, or in
            ' C:\.
            myOpenFile.DefaultExt = "PBN"
            myOpenFile.Multiselect = False
            myOpenFile.Title = "Select the PBN file to be printed by Handprint"
            myOpenFile.InitialDirectory = sInitialDirectory
            myOpenFile.Filter = "PBN files (*.pbn)|*.pbn|All files (*.*)|*.*"
            myOpenFile.FilterIndex = 1
            myOpenFile.FileName = ""
            If myOpenFile.ShowDialog() = DialogResult.OK Then
                sSelectedPBNfile = myOpenFile.FileName
                ' Makes room for the info label, which now shows the chosen file.
                Me.Height += 50
                Dim olbl As Label = Me.Controls(3)
                olbl.Visible = True
                olbl.Text = "File:  " + sSelectedPBNfile
                olbl.Refresh()
                iLoc = InStrRev(sSelectedPBNfile, ".")
                Debug.WriteLineIf(LDbg, "In floadPBN " + sSelectedPBNfile + " info")
                b1 = fChangeAndCopyJPG(0 = 1)
                Debug.WriteLineIf(LDbg, "fChangeAndCopyJPG: " + b1.ToString)
                ' The drive of the chosen file, for example D:. fAddEventFolders uses it below.
                sDataDrive = sSelectedPBNfile.Substring(0, 2)
                Debug.WriteLineIf(LDbg, "in showdialog ok sDataDrive: " + sDataDrive + "<--")
                ' iLoc is the 1-based position of the last backslash, so Substring(0, iLoc - 1) is
                ' the folder without its trailing separator.
                iLoc = InStrRev(sSelectedPBNfile.Replace("/", "\"), "\")
                sInitialDirectory = sSelectedPBNfile.Substring(0, iLoc - 1)
                iLoc = InStrRev(sInitialDirectory.ToUpper, "\EVENTS")
                iPLoc = InStrRev(sInitialDirectory.ToUpper, "\DATA")
                ' Takes the part between \Events\ and a closing \DATA. For
                ' D:\BOS\Events\Club\DATA, iLoc is 7 and the length is 23, so Substring(14, 23 -
                ' 12 - 7 = 4) gives Club.
                If iLoc > 0 And iPLoc > 0 Then
                    sEventName = sInitialDirectory.Substring(iLoc + 7, sInitialDirectory.Length - 12 - iLoc)
                End If
            Else
                MsgBox("No file selected", vbCritical, "Select the file again")
                ' Cancel re-enables the Load button and returns False.
                oButton = Me.Controls(1)
                oButton.Enabled = True
                Return False
            End If
        End If
        Debug.WriteLineIf(LDbg, "before splitting filename: " + sSelectedPBNfile)
        iLen = Len(sSelectedPBNfile)
        ' Splits the path from the name. sPath keeps its trailing backslash:
        ' D:\BOS\Events\Club\DATA\Club#1.pbn gives D:\BOS\Events\Club\DATA\ and Club#1.pbn. A bare
        ' name gets C:\ as its path.
        iLoc = InStrRev(sSelectedPBNfile.Replace("/", "\"), "\")
        If iLoc <> 0 Then
            sOnlyFile = sSelectedPBNfile.Substring(iLoc, iLen - iLoc)
            sPath = sSelectedPBNfile.Substring(0, iLoc)
        Else
            sOnlyFile = sSelectedPBNfile
            sPath = "C:\"
        End If
        Debug.WriteLineIf(LDbg, "sonlyfile: " + sOnlyFile)
        Debug.WriteLineIf(LDbg, "spath: " + sPath)
        ' The first two characters of the folder, for example D:.
        sBOSdrive = sPath.Substring(0, 2)
        Debug.WriteLineIf(LDbg, "sbosdrive: " + sBOSdrive)
        ' sEventWhole drops the extension, giving Club#1, and sEventName stops before the last #,
        ' giving Club. The # position is taken in sOnlyFile, which starts with the same characters
        ' as sEventWhole.
        iLoc = InStrRev(sOnlyFile, ".")
        If iLoc <> 0 Then
            sEventWhole = sOnlyFile.Substring(0, iLoc - 1)
        Else
            sEventWhole = sOnlyFile
        End If
        iLoc = InStrRev(sOnlyFile, "#")
        If iLoc <> 0 Then
            sEventName = sEventWhole.Substring(0, iLoc - 1)
        Else
            sEventName = sEventWhole
        End If
        Debug.WriteLineIf(LDbg, "sOnlyFile:" + sOnlyFile)
        Debug.WriteLineIf(LDbg, "sEventWhole: " + sEventWhole)
        Debug.WriteLineIf(LDbg, "sEventName: " + sEventName)
        ' Shows the bare file name in child 2 of the deals group, the file-name label.
        CType(Me.Controls(6).Controls(2), Label).Text = sOnlyFile
        ' A loaded file enables Make pdf, the JPG button and the add-event button.
        oButton = Me.Controls(2)
        oButton.Enabled = True
        oButton = Me.Controls(5).Controls(8)
        oButton.Enabled = True
        oButton = Me.Controls(5).Controls(6)
        oButton.Enabled = True
        ' A file already inside Events\<event>\DATA is used where it is. Its KBL, JPG and DLM
        ' files share its base name.
        If InStr(sSelectedPBNfile.ToUpper.Trim, "EVENTS\" & sEventName.ToUpper & "\DATA") > 0 Then
            'the file to be hand printed is top level PBNfile
            iLoc = InStrRev(sSelectedPBNfile, ".")
            ' iLoc is 1-based, so Substring(0, iLoc) keeps the dot: Club#1.pbn becomes Club#1.kbl.
            sKBLdriveFolderFileInEvent = sSelectedPBNfile.Substring(0, iLoc) + "kbl"
            sJPGdriveFolderFileInEvent = sSelectedPBNfile.Substring(0, iLoc) + "jpg"
            sDLMdriveFolderFileInEvent = sSelectedPBNfile.Substring(0, iLoc) + "dlm"
            sPBNdriveFolderFileInEvent = sSelectedPBNfile
            ' sm collects the message lines, sl the verbs for the title, and iLx counts the
            ' missing files.
            Dim sm As String = "", sl As String = "", iL1 As Integer, iLx As Integer = 0

            sm = sm & "Exists:" & vbNewLine & sSelectedPBNfile & vbNewLine & "--------------------------------------------------" & vbNewLine

            ' Each missing sibling file adds a message block, a verb and one to the count.
            If Not File.Exists(sDLMdriveFolderFileInEvent) Then
                sm = sm & "Convert" & vbNewLine & sDLMdriveFolderFileInEvent & vbNewLine &
                     "--------------------------------------------------" & vbNewLine
                sl = sl & "convert/"
                iLx = iLx + 1
            End If
            If Not File.Exists(sJPGdriveFolderFileInEvent) Then
                sm = sm & "Select:" & vbNewLine & sJPGdriveFolderFileInEvent & vbNewLine &
                     "--------------------------------------------------" & vbNewLine
                sl = sl & "select/"
                iLx = iLx + 1
            End If
            If Not File.Exists(sKBLdriveFolderFileInEvent) Then
                sm = sm & "Generate:" & vbNewLine & sKBLdriveFolderFileInEvent & vbNewLine &
                     "--------------------------------------------------" & vbNewLine
                sl = sl & "generate/"
                iLx = iLx + 1
            End If
            ' A missing file makes sl at least seven characters long. This step drops the last
            ' slash and adds the noun, in the plural from two files on: convert/generate/ becomes
            ' "convert/generate following files".
            iL1 = sl.Length
            If iL1 > 4 Then
                sl = sl.Substring(0, iL1 - 1) & " following file"
                If iLx >= 2 Then sl = sl & "s"
            End If

            ' The message only informs. The DLM is made below, the JPG through the logo steps, and
            ' the KBL in subMakePdf.
            If iLx = 0 Then
                MsgBox("All necessary files exist", vbInformation, "No need to copy/generate files")
            Else
                MsgBox(sm, vbInformation, "PBN exists, need to " + sl)
            End If

            ' The file used in place is opened for the read below.
            fl = New FileStream(sSelectedPBNfile, FileMode.Open, FileAccess.Read)
            sPBNdriveFolderFileInEvent = sSelectedPBNfile

        Else
            ' the file is not in the right folder structure
            b2 = fAddEventFolders()
            ' The standard place for a file from elsewhere is
            ' <drive>\BOS\Events\<event>\DATA\<event><session>.pbn. A _backup.pbn copy and KBL,
            ' JPG and DLM files of the same body sit beside it.
            sDataFolder = sDataDrive & "\BOS\Events\" & sEventName & "\DATA\"
            sPBNdriveFolderFileInEvent = sDataFolder & sEventName & sSession & ".pbn"
            sPBNdriveFolderFileInEventBU = sDataFolder & sEventName & sSession & "_backup.pbn"
            sKBLdriveFolderFileInEvent = sDataFolder & sEventName & sSession & ".kbl"
            sJPGdriveFolderFileInEvent = sDataFolder & sEventName & sSession & ".jpg"
            sDLMdriveFolderFileInEvent = sDataFolder & sEventName & sSession & ".dlm"
            ' A file already at the standard name is not copied. The comparison ignores case and
            ' outer spaces.
            If sSelectedPBNfile.ToUpper.Trim <> sPBNdriveFolderFileInEvent.ToUpper.Trim Then
                ' An existing standard copy is kept, and the text below is read from it instead of
                ' from the chosen file.
                If File.Exists(sPBNdriveFolderFileInEvent) Then
                    MsgBox("The PBN file already exists, no need to copy it. " & vbNewLine &
                           sPBNdriveFolderFileInEvent.ToUpper.Trim,
                           vbInformation, "In routine floadPBN of Handprint")
                Else

                    MsgBox("The PBN file does not exist in BOS\Events\data folder." + vbNewLine +
                           "Now we copy it from: " + vbNewLine + sSelectedPBNfile.ToUpper.Trim +
                           vbNewLine + vbNewLine + "   to  : " + sPBNdriveFolderFileInEvent.ToUpper.Trim,
                           vbInformation, "Copies 'from' --> 'to' [fLoadPBN]")
                    ' Replaces any old copy and backup with the chosen file.
                    If File.Exists(sPBNdriveFolderFileInEvent) Then File.Delete(sPBNdriveFolderFileInEvent)
                    If File.Exists(sPBNdriveFolderFileInEventBU) Then File.Delete(sPBNdriveFolderFileInEventBU)
                    FileCopy(sSelectedPBNfile, sPBNdriveFolderFileInEvent)
                    FileCopy(sSelectedPBNfile, sPBNdriveFolderFileInEventBU)
                End If
            End If
            ' In this branch the standard copy is the file that is read.
            fl = New FileStream(sPBNdriveFolderFileInEvent, FileMode.Open, FileAccess.Read)
        End If
        iLen = CType(fl.Length, Integer)
        Debug.WriteLineIf(LDbg, "Before read pbn in floadpbn size: " + iLen.ToString)
        Debug.WriteLineIf(LDbg, "pbn-file: " + fl.Name)
        br = New BinaryReader(fl)
        ' Reads the whole file into one string. ReadChars decodes with the reader's default UTF-8
        ' encoding.
        sMem = New String(br.ReadChars(iLen))
        fl.Close()
        Debug.WriteLineIf(LDbg, "pbn-file read ok: ")

        Debug.WriteLineIf(0 = 1, iLen.ToString + "-----------------------------------------------------------" + iCountCallsToReadPBN.ToString)
        Debug.WriteLineIf(0 = 1, sMem)
        Debug.WriteLineIf(0 = 1, iLen.ToString + "===========================================================" + iCountCallsToReadPBN.ToString)

        ' A file counts as holding deals only if some deal tag starts with N:. Otherwise the file
        ' is marked unusable, and the user may delete the chosen file together with the event's
        ' files and folders.
        If InStr(sMem, sSearchE) = 0 Then
            bCannotUseThisFile = True
            If MsgBox("This file does not contains any deal information. " & vbNewLine & "No idea to put it into 'events'-folder. " & vbNewLine & vbNewLine & "Why no deals?? Shall we kill the original file: " & vbNewLine & sSelectedPBNfile, vbCritical + vbYesNo + vbDefaultButton2 + vbQuestion, "Please select another PBN") = vbYes Then
                File.Delete(sSelectedPBNfile)
                b3 = fDeleteEventFolders()
            End If
        ElseIf InStr(sMem, "[Competition ""Individuals""]") > 0 Then
            ' Individual contests are allowed but flagged with a warning.
            MsgBox("This file that contains an individual contest. " & vbNewLine &
                   "Be careful, check the outcome of files and " & vbNewLine &
                   "compare to PBN or HTML ", vbExclamation, "Conversion is done in 'HandprintPBN.exe'")
            bCannotUseThisFile = False
        Else
            bCannotUseThisFile = False
        End If
        ' An unusable file returns False here, and subMakePdf then refuses to run.
        If bCannotUseThisFile Then Return fLoadPBN
        ' Strips spaces before each line break in runs of 8, 4, 2 and 1, so up to 15 spaces go in
        ' one pass. For example, 15 spaces become 7, then 3, then 1, then none.
        sPBNstm = sMem.Replace("        " & vbNewLine, vbNewLine)
        sLayer = sPBNstm.Replace("    " & vbNewLine, vbNewLine)
        sPBNstm = sLayer.Replace("  " & vbNewLine, vbNewLine)
        sLayer = sPBNstm.Replace(" " & vbNewLine, vbNewLine)
        ' Drops blank lines at the end two characters at a time while the last four characters are
        ' two line breaks. This leaves one final line break: text ending in ] and three CRLFs ends
        ' in ] and one CRLF.
        Do
            bTrimmed = False
            iLoc = sLayer.Length
            Debug.WriteLineIf(LDbg, "size is now before: " + sLayer.Length.ToString)
            sPBNstm = sLayer.Substring(iLoc - 4, 4)
            If sPBNstm = vbNewLine & vbNewLine Then
                bTrimmed = True
                sLayer = sLayer.Substring(0, iLoc - 2)
            End If
        Loop While bTrimmed
        sMem = sLayer
        Debug.WriteLineIf(LDbg, "size is now after: " + sMem.Length.ToString)
        ' The cleaned text replaces the standard copy. For a file used in place, that copy is the
        ' chosen file itself.
        If File.Exists(sPBNdriveFolderFileInEvent) Then File.Delete(sPBNdriveFolderFileInEvent)

        Debug.WriteLineIf(LDbg, "second time sPBNdriveFolderFileInEvent: " + sPBNdriveFolderFileInEvent)
        iLen = Len(sLayer)
        Debug.WriteLineIf(0 = 1, iLen.ToString + "++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++" + iCountCallsToReadPBN.ToString)
        Debug.WriteLineIf(0 = 1, sLayer)
        Debug.WriteLineIf(0 = 1, iLen.ToString + "??????????????????????????????????????????????????????????????????????????" + iCountCallsToReadPBN.ToString)
        File.WriteAllText(sPBNdriveFolderFileInEvent, sMem)

        ' A deal tag with empty text stops the load. The chosen file opens in an editor for
        ' correction, and the function returns False.
        If InStr(sMem, sSearchL) > 0 Then
            MsgBox("At least one deal is without deal information." & vbNewLine &
                   "Cannot process such data. Please correct. You" & vbNewLine &
                   "can manually delete the results without deals" & vbNewLine &
                    "File name is:" & vbNewLine &
                   sSelectedPBNfile,
                   vbCritical, "Now exiting this PBN load!")
            Process.Start(New ProcessStartInfo With {
                .FileName = "WordPad.exe",
                .Arguments = """" & sSelectedPBNfile & """"
            })
            Exit Function
        End If

        ' Counts the deal tags; each search after a hit starts one character further on.
        iLoc = 0
        iLen = InStr(sMem, sSearchA)
        Do Until iLen = 0
            iLoc += 1
            iWrite = iLen
            iLen = InStr(iWrite + 1, sMem, sSearchA)
        Loop
        Debug.WriteLineIf(LDbg, "before Controls(6).Controls(6)  first time")
        ' Child 6 of the deals group is the large count label. Here it shows the raw count, before
        ' any cap.
        With CType(Me.Controls(6).Controls(6), Label)
            iPBNdealsInFile = iLoc
            .Text = iPBNdealsInFile.ToString
            .Refresh()
        End With
        ' Deals are cut out from the end of the text backward. iWrite is the tag length 7, and
        ' iLen is the 1-based position of the last tag.
        iWrite = Len(sSearchA)
        iLen = InStrRev(sMem, sSearchA)
        iDealsRead = 0
        Debug.WriteLineIf(LDbg, "first iPBNdealsInFile: " + iPBNdealsInFile.ToString)
        ' The count is capped at iMaxdeals. sPBNdeals gets at least indexes 0 to 100, so the
        ' filler loop can reach 99.
        If iPBNdealsInFile > iMaxdeals Then iPBNdealsInFile = iMaxdeals
        Debug.WriteLineIf(LDbg, "now  iPBNdealsInFile: " + iPBNdealsInFile.ToString)
        If iPBNdealsInFile >= 99 Then
            ' With 99 or more deals the array ends at count + 1; otherwise it ends at 100.
            ReDim sPBNdeals(1 + iPBNdealsInFile)
        Else
            ReDim sPBNdeals(100)
        End If
        Debug.WriteLineIf(LDbg, "now  iPBNdealsInFile: 100")
        ' iLoc still holds the uncapped count, so a file with 161 or more tags is rejected here.
        If iLoc >= 161 Then
            MsgBox("There are more than 160 deals" + vbNewLine + "in one file. This is too much" + vbNewLine + "for Handprint. Exiting reading" + vbNewLine + "of PBN-file", vbCritical, "Change your PBN")
            Return False
        End If

        ' For files of up to 48 deals, the last-deal box is preset to the count.
        If iPBNdealsInFile <= 48 Then
            CType(Controls(6).Controls(5), ComboBox).SelectedItem = iPBNdealsInFile.ToString
        End If

        ' Each pass takes the text after the last tag's opening quote. If that text is 59
        ' characters or longer, 69 are kept: the two-character prefix and a 67-character deal,
        ' without the closing quote and bracket. The text is then cut just after that tag's [, so
        ' the next search finds the tag before it. Storing from iLoc downward puts the k-th deal
        ' of the file at sPBNdeals(k).
        Do
            iPLoc = Len(sMem)
            sPBNdeals(iLoc) = sMem.Substring(iLen + iWrite - 1, iPLoc - iLen - iWrite)
            If Len(sPBNdeals(iLoc)) >= 59 Then
                sPBNdeals(iLoc) = sPBNdeals(iLoc).Substring(0, 69)
            End If
            sMem = sMem.Substring(0, iLen)
            iLen = InStrRev(sMem, sSearchA)
            iLoc = iLoc - 1
            iDealsRead = iDealsRead + 1
        Loop While iLen <> 0

        ' After the loop the count equals the number of tags actually cut out.
        iPBNdealsInFile = iDealsRead

        ' Index 0 is unused; deals start at 1.
        sPBNdeals(0) = String.Empty
        ' The slots after the last deal, up to 99, get filler deals. Their prefix follows the deal
        ' number: N, E, S, W for remainders 1, 2, 3 and 0, so deal 6 gets E:. In each filler,
        ' every hand holds all 13 cards of one suit.
        If iPBNdealsInFile < 99 Then
            If iPBNdealsInFile <= 98 Then
                iLoc = iPBNdealsInFile + 1
                Do Until iLoc > 99
                    If iLoc Mod 4 = 1 Then
                        sPBNdeals(iLoc) = "N:AKQJT98765432... .AKQJT98765432.. ..AKQJT98765432. ...AKQJT98765432"
                    ElseIf iLoc Mod 4 = 2 Then
                        sPBNdeals(iLoc) = "E:AKQJT98765432... .AKQJT98765432.. ..AKQJT98765432. ...AKQJT98765432"
                    ElseIf iLoc Mod 4 = 3 Then
                        sPBNdeals(iLoc) = "S:AKQJT98765432... .AKQJT98765432.. ..AKQJT98765432. ...AKQJT98765432"
                    ElseIf iLoc Mod 4 = 0 Then
                        sPBNdeals(iLoc) = "W:AKQJT98765432... .AKQJT98765432.. ..AKQJT98765432. ...AKQJT98765432"
                    End If
                    iLoc = iLoc + 1
                Loop
            End If
        End If
        Dim oLabel As Label
        Debug.WriteLineIf(LDbg, "before Controls(6).Controls(6) econd time")
        ' The count label shows the final count and is then disabled.
        oLabel = CType(Me.Controls(6).Controls(6), Label)

        Debug.WriteLineIf(LDbg, "iPBNdealsInFile.ToString " + iPBNdealsInFile.ToString)
        oLabel.Enabled = True
        oLabel.Visible = True
        oLabel.Text = iPBNdealsInFile.ToString
        oLabel.Enabled = False
        Debug.WriteLineIf(LDbg, "before olbl.refresh")
        oLabel.Refresh()
        If iPBNdealsInFile >= 4 Then
            Debug.WriteLineIf(LDbg, "------0----------------------ii " & iLoc)
            Debug.WriteLineIf(LDbg, sPBNdeals(0))
            Debug.WriteLineIf(LDbg, "------1----------------------kk " & iLen)
            Debug.WriteLineIf(LDbg, sPBNdeals(1))
            Debug.WriteLineIf(LDbg, "------2----------------------mm " & iDealsRead)
            Debug.WriteLineIf(LDbg, sPBNdeals(2))
            Debug.WriteLineIf(LDbg, "------3----------------------nn " & iWrite)
            Debug.WriteLineIf(LDbg, sPBNdeals(3))

            Debug.WriteLineIf(LDbg, "------4----------------------")
            Debug.WriteLineIf(LDbg, sPBNdeals(4))

            Debug.WriteLineIf(LDbg, "------" & (iPBNdealsInFile - 3) & "---------------------")

            Debug.WriteLineIf(LDbg, sPBNdeals(iPBNdealsInFile - 3))
            Debug.WriteLineIf(LDbg, "------" & (iPBNdealsInFile - 2) & "---------------------")

            Debug.WriteLineIf(LDbg, sPBNdeals(iPBNdealsInFile - 2))
            Debug.WriteLineIf(LDbg, "------" & (iPBNdealsInFile - 1) & "---------------------")

            Debug.WriteLineIf(LDbg, sPBNdeals(iPBNdealsInFile - 1))
            Debug.WriteLineIf(LDbg, "------" & iPBNdealsInFile & "---------------------")

            Debug.WriteLineIf(LDbg, sPBNdeals(iPBNdealsInFile))
            Debug.WriteLineIf(LDbg, "------end--------------------")
        End If
        oButton = Me.Controls(5).Controls(8)
        oButton.BackColor = Color.Transparent
        oButton.ForeColor = Color.Black

        Debug.WriteLineIf(LDbg, "sJPGdriveFolderFileInEvent " & sJPGdriveFolderFileInEvent)
        ' An existing event JPG is shown. Otherwise the JPG used at the last Make pdf, sMemoryJPG,
        ' is copied in. With neither file, the button turns red and asks for a logo.
        If File.Exists(sJPGdriveFolderFileInEvent) Then
            oButton.Text = "Perhaps you want to change the JPG logo file"
            b4 = fShowDefaultJPG(LDbg)
        Else
            If File.Exists(sMemoryJPG) Then
                FileCopy(sMemoryJPG, sJPGdriveFolderFileInEvent)
                oButton.Text = "This is the default JPG used last time"
                b4 = fShowDefaultJPG(LDbg)
            Else
                oButton.Text = "You must select the JPG logo file"
                oButton.BackColor = Color.DarkRed
                oButton.ForeColor = Color.LightGreen
            End If
        End If

        oButton.Enabled = True

        Debug.WriteLineIf(LDbg, "sDLMdriveFolderFileInEvent " & sDLMdriveFolderFileInEvent)

        ' Without a DLM, deals 1 to 99, fillers included, are converted into mCards, one 4×4
        ' MyCrdN table per deal, and saved as one DLM file. Deals after 99 are not in it.
        If Not File.Exists(sDLMdriveFolderFileInEvent) Then
            Debug.WriteLineIf(LDbg, "sDLMdriveFolderFileInEvent does not exist " & sDLMdriveFolderFileInEvent)
            iLoc = 1
            Do
                b5 = mkPBN2CRDn(sPBNdeals(iLoc))
                iPLoc = 0
                Do
                    iLen = 0
                    Do
                        mCards(iPLoc, iLen, iLoc) = MyCrdN(iPLoc, iLen)
                        iLen = iLen + 1
                    Loop Until iLen > 3
                    iPLoc = iPLoc + 1
                Loop Until iPLoc > 3

                iLoc = iLoc + 1
            Loop Until iLoc > 99
            ' fSaveToDLM gets the path and the range 1 to 99.
            b6 = fSaveToDLM(sDLMdriveFolderFileInEvent, 1, 99, False)
        Else
            Debug.WriteLineIf(LDbg, "sDLMdriveFolderFileInEvent exists " & sDLMdriveFolderFileInEvent)

        End If
        ' Returns True only if no step flag became False. Otherwise the first failed step in this
        ' nesting order is named in the message.
        If b1 Then
            If b2 Then
                If b3 Then
                    If b4 Then
                        If b5 Then
                            If b6 Then
                                fLoadPBN = True
                                Debug.WriteLineIf(1 = 1, "function fLoadPBN successfully to end")
                                Exit Function
                            Else
                                sPBNstm = "fSaveToDLM"
                            End If
                        Else
                            sPBNstm = "mkPBN2CRDn"
                        End If
                    Else
                        sPBNstm = "fShowDefaultJPG"
                    End If
                Else
                    sPBNstm = "fDeleteEventFolders"
                End If
            Else
                sPBNstm = "fAddEventFolders"
            End If
        Else
            sPBNstm = "fChangeAndCopyJPG()"
        End If
        GoTo L1
' Any runtime error lands here and shows the same message as a failed step; the function then
' returns False.
L0:
        sPBNstm = "general error"
L1:
        MsgBox("Error in reading PBN or converting to DLM or in function", vbOKOnly, "fLoadPBN " + sPBNstm)

    End Function


    ''' <summary>
    ''' Click handler of Make pdf. It checks the choices and copies the controls into the shared
    ''' fields. Then it writes the ini files, makes the KBL when needed, and starts the print
    ''' program with the DATA-folder ini as its argument.
    ''' </summary>
    Private Sub subMakePdf(sender As Object, e As EventArgs)
        ' bShowDataToIni is a local switch. Set to True, it writes the ini values to debug output
        ' and does not start the print program.
        Dim iLoc As Integer = 0, bShowDataToIni As Boolean = False, bLDbg As Boolean = True, sPathKghp As String, bStartHandprint As Boolean = False
        On Error GoTo L0
        If bShowDataToIni Then MsgBox("Variable bShowDataToIni in subMakePdf" & vbNewLine &
                                      "is set to 'true'. This inhibits the" & vbNewLine &
                                      "start if program HandPrintPBN",
                                       vbCritical, "Did you forget this??")
        If bCannotUseThisFile Then
            MsgBox("Cannot use this", vbCritical, "Exiting sub")
            Exit Sub
        End If

        ' The items run from 1 to 160 in order, so SelectedIndex + 1 is the deal number. The first
        ' deal must be smaller than the last, so a range of one deal is refused.
        With CType(Me.Controls(6).Controls(4), ComboBox)
            iFirstDealToPrint = CType(.SelectedIndex + 1, String)
        End With
        With CType(Me.Controls(6).Controls(5), ComboBox)
            iLastDealToPrint = CType(.SelectedIndex + 1, String)
        End With

        If CInt(iFirstDealToPrint) >= CInt(iLastDealToPrint) Then
            MsgBox("First deal [" & iFirstDealToPrint & "] must be smaller than last deal [" & iLastDealToPrint & "]",
                   vbCritical, "Change values")
            Exit Sub
        End If

        ' Zero means no size row is chosen.
        If iIndexToDealsPerPage = 0 Then
            MsgBox("You must first select deals on page", vbCritical, "Do selection")
            Exit Sub
        End If
        If iSuitSymbol = 0 Then
            MsgBox("You must first select suit symbols for printing", vbCritical, "Do selection")
            Exit Sub
        End If

        ' Children 4 to 7 of group 8 and children 10 and 11 of group 7 are the check boxes, in the
        ' order their fMk functions add them.
        bHonorPointsChecked = CType(Controls(8).Controls(4), CheckBox).Checked
        bStatisiticsChecked = CType(Controls(8).Controls(5), CheckBox).Checked
        bPrintLogo = CType(Controls(8).Controls(6), CheckBox).Checked
        bMakeableChecked = CType(Controls(8).Controls(7), CheckBox).Checked
        bBoldHeader = CType(Controls(7).Controls(10), CheckBox).Checked
        bBoldCards = CType(Controls(7).Controls(11), CheckBox).Checked

        ' The four header boxes: children 2 and 3 form the left column, children 4 and 5 the right
        ' column.
        sFirstRowLeft = Me.Controls(5).Controls(2).text
        sSecondRowLeft = Me.Controls(5).Controls(3).text
        sFirstRowRight = Me.Controls(5).Controls(4).text
        sSecondRowRight = Me.Controls(5).Controls(5).text
        ' Recomputes sDataFolder, which decides where the ini is written and what the print
        ' program receives.
        bOK = fAddEventFolders()

        Debug.WriteLineIf(bShowDataToIni, "--------writing to ini start -----------------")
        Debug.WriteLineIf(bShowDataToIni, "sselectedPBNfile: " + sSelectedPBNfile)
        Debug.WriteLineIf(bShowDataToIni, "sPBNdriveFolderFileInEvent: " + sPBNdriveFolderFileInEvent)
        Debug.WriteLineIf(bShowDataToIni, "sEventName: " + sEventName)
        Debug.WriteLineIf(bShowDataToIni, "sSelectedJPGfile: " + sSelectedJPGfile)
        Debug.WriteLineIf(bShowDataToIni, "sJPGdriveFolderFileInEvent: " + sJPGdriveFolderFileInEvent)
        Debug.WriteLineIf(bShowDataToIni, "sKBLdriveFolderFileInEvent: " + sKBLdriveFolderFileInEvent)
        Debug.WriteLineIf(bShowDataToIni, "sLeftUpper: " + sFirstRowLeft)
        Debug.WriteLineIf(bShowDataToIni, "sLeftLower: " + sSecondRowLeft)
        Debug.WriteLineIf(bShowDataToIni, "sRightUpper: " + sFirstRowRight)
        Debug.WriteLineIf(bShowDataToIni, "sRightLower: " + sSecondRowRight)
        Debug.WriteLineIf(bShowDataToIni, "iFirstdeal: " + iFirstDealToPrint)
        Debug.WriteLineIf(bShowDataToIni, "iLastdeal: " + iLastDealToPrint)
        Debug.WriteLineIf(bShowDataToIni, "iIndexToDealsPerPage: " & iIndexToDealsPerPage)
        Debug.WriteLineIf(bShowDataToIni, "iSuitSymbol: " & iSuitSymbol)
        Debug.WriteLineIf(bShowDataToIni, "bBoldHeader: " + bBoldHeader.ToString)
        Debug.WriteLineIf(bShowDataToIni, "bBoldCards: " + bBoldCards.ToString)
        Debug.WriteLineIf(bShowDataToIni, "bMakeableChecked: " + bMakeableChecked.ToString)
        Debug.WriteLineIf(bShowDataToIni, "bHonorPointsChecked: " + bHonorPointsChecked.ToString)
        Debug.WriteLineIf(bShowDataToIni, "bStatisiticsChecked: " + bStatisiticsChecked.ToString)
        Debug.WriteLineIf(bShowDataToIni, "--------writing to ini end -----------------")

        ' Writes the ini to DATA and to aux_files. On an error it returns False, and this sub
        ' carries on.
        bOK = fWriteKludgeINI("subMakePdf", 0 = 1)

        ' When no KBL exists and makeable is checked, the user must agree to solve every deal.
        ' Declining leaves the sub without writing a KBL or starting the print program.
        If Not File.Exists(sKBLdriveFolderFileInEvent) Then
            bStartHandprint = False
            bMakeableExists = False
            If bMakeableChecked Then

                If MsgBox("No Makeable File exists, shall we generate one?" & vbNewLine & vbNewLine & "Solving is done with Bo Haglund's DDS-program version 2.84." + vbNewLine +
                           "The dll we are using is th multithread-fullmemory version." + vbNewLine +
                           "By design you cannot use Handprint without an existing" & vbNewLine &
                           "Makeable file." & vbNewLine & vbNewLine & "Many thanks to Bo!", vbQuestion + vbYesNo, "Makeable is needed for Optimum contracts") <> vbYes Then
                    Exit Sub
                End If

                ' The progress bar and the info label are shown during solving.
                bGeneratingMakeable = True
                Dim oProgress As ProgressBar, olbl As Label
                oProgress = Me.Controls(0)
                olbl = Me.Controls(3)
                oProgress.Visible = True
                olbl.Visible = True
                olbl.Text = "Calculating makeable using Bo Haglund's DD-solver"
                olbl.Refresh()

                bOK = fGenerateMakeable(0 = 1)
                ' A runtime error while solving returns False: no KBL is written and HandprintPBN
                ' is not started.
                If Not bOK Then oProgress.Visible = False : olbl.Text = "" : Exit Sub
                Application.DoEvents()
                oProgress.Visible = False
                olbl.Text = "Everything solved, starting HandPrint after 5 seconds"
                olbl.Refresh()
                bStartHandprint = True
                ' Blocks the UI thread for five seconds.
                Sleep(5000)
                ' Takes back the 50 pixels that fLoadPBN added for the info label.
                Me.Height -= 50
                olbl.Text = ""
            End If
            ' fWriteKBL opens its file with CreateNew, which fails on an existing file, so any old
            ' file is deleted first.
            If File.Exists(sKBLdriveFolderFileInEvent) Then File.Delete(sKBLdriveFolderFileInEvent)
            bOK = fWriteKBL()
        Else
            ' An existing KBL is reused as it is.
            bStartHandprint = True
            bMakeableExists = True
        End If

        ' Builds the print program's path next to this executable. For C:\Prog\FrontHandPrint.exe
        ' the folder part is C:\Prog\, and adding the backslash-led file name doubles the
        ' separator, which the Replace calls fold back.
        sPathKghp = Application.ExecutablePath
        iLoc = InStrRev(sPathKghp.Replace("/", "\"), "\")
        If iLoc > 0 Then
            sPathKghp = sPathKghp.Substring(0, iLoc) + "\HandprintPBN.exe"
            sPathKghp = sPathKghp.Replace("\\\", "\")
            sPathKghp = sPathKghp.Replace("\\", "\")
        Else
            ' A path with no backslash at all sets bShowDataToIni, which skips the start.
            MsgBox("program cannot be in root " & vbNewLine & sPathKghp, vbCritical, "Now exiting doing nothing")
            bShowDataToIni = True
        End If

        If Not bShowDataToIni Then
            ' The print program starts only when a KBL existed or was just made.
            If bStartHandprint Then
                Dim HPstart As New ProcessStartInfo
                HPstart.FileName = sPathKghp
                Debug.WriteLineIf(bLDbg, "HPstart.FileName: " & HPstart.FileName)
                ' The ini path is quoted so that spaces in folder names survive.
                HPstart.Arguments = """" & sDataFolder & sPrintIniName & """"
                Debug.WriteLineIf(bLDbg, "HPstart.Arguments: " & HPstart.Arguments)
                Process.Start(HPstart)
                Debug.WriteLineIf(bLDbg, "HPstart command given for file ín release folder")
            End If
            Debug.WriteLineIf(bLDbg, "HPstart command given: ")
        Else
            Debug.WriteLine(sPathKghp & " " & sDataFolder & "PrintPBNdata.ini bshowdatatoini: " & bShowDataToIni.ToString)
        End If

        Debug.WriteLineIf(1 = 1, "submakepdf successfully to end")
        ' Remembered so that the next fLoadPBN can copy this logo into an event without one.
        sMemoryJPG = sJPGdriveFolderFileInEvent

        Exit Sub
' A runtime error ends the sub here with only a debug line.
L0:
        Debug.WriteLineIf(1 = 1, " some problem in subMakePdf")

    End Sub
    ''' <summary>
    ''' Lets the user pick a date in the header group's picker and waits in a DoEvents loop until
    ''' subSelectDate clears bWaitForDate. It then writes the weekday into the upper right box and
    ''' appends the date to the lower right box.
    ''' </summary>
    Private Sub subAddDate(sender As Object, e As EventArgs)
        ' A Static local, so the hint shows once per run regardless of FrontHandPrint_Activated.
        Static bHintShown As Boolean
        Dim siDate As String = ""
        If Not bHintShown Then
            siDate += "First select month, then click another " & vbNewLine
            siDate += "time on date selector button to select " & vbNewLine
            siDate += "your day of month!" & vbNewLine
            MsgBox(siDate, vbInformation, "Year the same way.")
            bHintShown = True
        End If
        On Error GoTo 0
        Dim dte As DateTimePicker = Me.Controls(5).Controls(9)

        dte.Visible = True
        ' BringToFront moves the picker to index 0 of the header group's Controls and shifts the
        ' other children up by one. SendToBack after the wait puts it last again, at index 9,
        ' before the index lookups below.
        dte.BringToFront()
        Debug.WriteLine("subAddDate start")
        ' Keeps the UI responsive while waiting; the picker's ValueChanged event ends the loop.
        Do While bWaitForDate
            Application.DoEvents()
        Loop
        dte.SendToBack()
        Debug.WriteLine("subAddDate ste=" + sDate)

        ' A short date with dots is read as day.month.year. It gives the weekday and becomes
        ' year-month-day, with one-digit parts padded to two. A short date without dots is
        ' appended unchanged.
        If InStr(sDate, ".") > 0 Then
            Dim sDateParts() As String = sDate.Split("."c)
            ' DayOfWeek gives 0 for Sunday through 6 for Saturday, which is the row index into
            ' sWeekDays.
            Dim iWeekDay As Integer = CType(New DateTime(CType(sDateParts(2), Integer), CType(sDateParts(1), Integer), CType(sDateParts(0), Integer)).DayOfWeek, Integer)
            ' The upper right box gets the Finnish weekday name, which replaces its text.
            CType(Me.Controls(5).Controls(4), TextBox).Text = sWeekDays(iWeekDay, 0)
            For iPart As Integer = 0 To 2
                If Len(sDateParts(iPart)) < 2 Then sDateParts(iPart) = "0" & sDateParts(iPart)
            Next
            sDate = (sDateParts(2) & "-" & sDateParts(1) & "-" & sDateParts(0)).Trim

        End If
        Debug.WriteLine("subAddDate end " + sDate.ToString)

        ' The date is appended after a space, so repeated picks add more dates.
        With CType(Me.Controls(5).Controls(5), TextBox)
            .Text += " " & sDate
        End With
        dte.Visible = False
        ' Re-armed for the next date pick.
        bWaitForDate = True
    End Sub
    ''' <summary>
    ''' Click handler of the JPG button; it works only while the logo is on. It first tries
    ''' fChangeAndCopyJPG. When that gives no event JPG, the user picks a file, which is copied into
    ''' the event. The file is also copied to the aux logo when that does not exist yet.
    ''' </summary>
    Private Sub subAddJPG(sender As Object, e As EventArgs)
        If bPrintLogo Then
            Debug.WriteLine("sMyJPGdriveFolderFile: " + sJPGdriveFolderFileAux + " exists: " & File.Exists(sJPGdriveFolderFileAux))
            MsgBox("sJPGdriveFolderFileAux: " + vbNewLine + sJPGdriveFolderFileAux + vbNewLine & "exists: " + File.Exists(sJPGdriveFolderFileAux).ToString, vbInformation, "subAddJPG of FrontHandPrint ")
            MsgBox("sJPGdriveFolderFileInEvent: " + vbNewLine + sJPGdriveFolderFileInEvent + vbNewLine & "exists: " + File.Exists(sJPGdriveFolderFileInEvent).ToString, vbInformation, "subAddJPG of FrontHandPrint ")
            bOK = fChangeAndCopyJPG(0 = 1)
            With myOpenFile
                If bOK Then
                    bOK = fShowDefaultJPG(0 = 1)
                    Exit Sub
                Else
                    .DefaultExt = "JPG"
                    .Multiselect = False
                    .Title = "Select the JPG file to be added to header"
                    .InitialDirectory = sFolderForKGBsProgramsWithDrive
                    .Filter = "JPG files (*.jpg)|*.jpg|All files (*.*)|*.*"
                    .FilterIndex = 1
                    .FileName = ""
                    If .ShowDialog() = DialogResult.OK Then
                        sSelectedJPGfile = myOpenFile.FileName
                        ' An existing event JPG is replaced.
                        If File.Exists(sJPGdriveFolderFileInEvent) Then File.Delete(sJPGdriveFolderFileInEvent)
                        FileCopy(sSelectedJPGfile, sJPGdriveFolderFileInEvent)

                        ' The first chosen logo becomes the aux standard, which fChangeAndCopyJPG
                        ' copies into later events.
                        If Not File.Exists(sJPGdriveFolderFileAux) Then
                            FileCopy(sSelectedJPGfile, sJPGdriveFolderFileAux)
                        End If

                        Dim oButton As Button = Me.Controls(5).Controls(8)

                        oButton.Text = "Selected: " & sJPGdriveFolderFileInEvent
                        oButton.BackColor = Color.Transparent
                        oButton.ForeColor = Color.Black
                    Else
                        ' On cancel, the aux logo fills a missing event JPG. When the event JPG
                        ' already exists, the message is shown instead.
                        If File.Exists(sJPGdriveFolderFileAux) Then
                            If Not File.Exists(sJPGdriveFolderFileInEvent) Then
                                FileCopy(sJPGdriveFolderFileAux, sJPGdriveFolderFileInEvent)
                            Else
                                MsgBox("No file was selected", vbCritical, "Select the file again [subAddHPG}")
                            End If
                        End If
                    End If
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Appends the event name to the upper right header box; a PBN must be loaded first.
    ''' </summary>
    Private Sub subAddEvent(sender As Object, e As EventArgs)
        Dim oText As TextBox
        oText = Me.Controls(5).Controls(4)
        If sEventName <> "" Then
            oText.Text = oText.Text + " " + sEventName
        Else
            MsgBox("You must first select a PBN file", vbExclamation, "Missing PBN")
        End If
    End Sub
    ''' <summary>
    ''' ValueChanged handler of the date picker. Clearing bWaitForDate ends subAddDate's wait.
    ''' </summary>
    Private Sub subSelectDate(sender As Object, e As EventArgs)
        ' The picked date's short form as the current culture writes it, without the time.
        sDate = CType(sender, DateTimePicker).Value.ToShortDateString

        bWaitForDate = False
    End Sub

    Private Sub subHonorPoints(sender As Object, e As EventArgs)
    End Sub
    Private Sub subStatistics(sender As Object, e As EventArgs)
    End Sub
    ''' <summary>
    ''' Logo check box handler: keeps bPrintLogo in step and shows the JPG button only while the
    ''' logo is on.
    ''' </summary>
    Private Sub subLOGO(sender As Object, e As EventArgs)
        bPrintLogo = CType(Controls(8).Controls(6), CheckBox).Checked
        Controls(5).Controls(8).Visible = bPrintLogo
    End Sub
    Private Sub subMakeable(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' Radio tags are 3, 7, 11 and so on for rows 1, 2, 3, so (tag - 3) \ 4 + 1 is the row; tag 55
    ''' gives row 14. The row's deal count and orientation set iMaxPerPage, sLandscape and the ini
    ''' code: 24 with Landscape gives 24L, and 24 with Portrait gives 24.
    ''' </summary>
    Private Sub subSelectDealsPerPage(sender As Object, e As EventArgs)
        Dim iRowFromZero As Integer = (CType(CType(sender, RadioButton).Tag, Integer) - 3) \ 4
        iIndexToDealsPerPage = iRowFromZero + 1
        If sButtonAspect(iIndexToDealsPerPage) = "Portrait" Then
            sLandscape = "No"
        Else
            sLandscape = "Yes"
        End If
        sDealsPerPageInfoToHandPrint = sLandscape.Substring(0, 1)
        If sDealsPerPageInfoToHandPrint = "Y" Then
            sDealsPerPageInfoToHandPrint = "L"
        Else
            sDealsPerPageInfoToHandPrint = ""
        End If
        iMaxPerPage = CType(sButtonExplanation(iIndexToDealsPerPage), Integer)
        sDealsPerPageInfoToHandPrint = sButtonExplanation(iIndexToDealsPerPage) & sDealsPerPageInfoToHandPrint
    End Sub
    ''' <summary>
    ''' The suit-symbol radio tags are 1, 2 and 3, and the ini stores them as optColor1 to
    ''' optColor3.
    ''' </summary>
    Private Sub subSelectSuitIndex(sender As Object, e As EventArgs)
        iSuitSymbol = CType(CType(sender, RadioButton).Tag, Integer)
    End Sub

    ''' <summary>
    ''' Fills the text tables that the frame builders read. In the three sButton arrays, row 0 is
    ''' the column heading and rows 1 to 18 are one page layout each. sButtonExplanation must stay a
    ''' whole number for rows 1 to 18, because subSelectDealsPerPage converts it to Integer.
    ''' </summary>
    Private Function fSetDataForRadioButtons(bDbg As Boolean) As Boolean
        ' Row 7 repeats Sunday; DayOfWeek gives only 0 to 6.
        sWeekDays(0, 0) = "Sunnuntai"
        sWeekDays(1, 0) = "Maanantai"
        sWeekDays(2, 0) = "Tiistai"
        sWeekDays(3, 0) = "Keskiviikko"
        sWeekDays(4, 0) = "Torstai"
        sWeekDays(5, 0) = "Perjantai"
        sWeekDays(6, 0) = "Lauantai"
        sWeekDays(7, 0) = "Sunnuntai"

        sWeekDays(0, 1) = "Söndag"
        sWeekDays(1, 1) = "Måndag"
        sWeekDays(2, 1) = "Tisdag"
        sWeekDays(3, 1) = "Onsdag"
        sWeekDays(4, 1) = "Tordag"
        sWeekDays(5, 1) = "Fredag"
        sWeekDays(6, 1) = "Lördag"
        sWeekDays(7, 1) = "Söndag"

        sWeekDays(0, 2) = "Sunday"
        sWeekDays(1, 2) = "Monday"
        sWeekDays(2, 2) = "Tuesday"
        sWeekDays(3, 2) = "Wednesday"
        sWeekDays(4, 2) = "Thursday"
        sWeekDays(5, 2) = "Friday"
        sWeekDays(6, 2) = "Saturday"
        sWeekDays(7, 2) = "Sunday"

        sHeaderTexts(0) = "Header Texts and Picture in Header"
        sHeaderTexts(1) = "Upper left row"
        sHeaderTexts(2) = "Lower left row"
        sHeaderTexts(3) = "Upper right row"
        sHeaderTexts(4) = "Lower right row"
        sHeaderTexts(5) = "Add event name to upper right row"
        sHeaderTexts(6) = "Add selected date to lower right row"
        sHeaderTexts(7) = "eg. Your Club Name"
        sHeaderTexts(8) = "eg. Competition Name"
        sHeaderTexts(9) = "eg. Scoring type"
        sHeaderTexts(10) = "eg. Director name"
        sHeaderTexts(11) = "Add Logo in JPG Format"

        sPrintingOptions(0) = "Select Printing Options"
        sPrintingOptions(1) = "Suit symbol colors"
        sPrintingOptions(2) = "Blue, Red, Orange, Green"
        sPrintingOptions(3) = "Black, Red, Orange, Grey"
        sPrintingOptions(4) = "Black Outline"
        sPrintingOptions(5) = "Bolding"
        sPrintingOptions(6) = "Bold headers"
        sPrintingOptions(7) = "Bold deal info"
        ' Bitmap files loaded from sCardSymbolFolder as pictures for the three suit-symbol radios.
        sPrintingOptions(8) = "color41.bmp"
        sPrintingOptions(9) = "color42.bmp"
        sPrintingOptions(10) = "color43.bmp"

        sDealsToPrint(0) = "Select Deals to Print"
        sDealsToPrint(1) = "First deal number"
        sDealsToPrint(2) = "Last deal number"
        sDealsToPrint(3) = "PBN file name comes here"
        sDealsToPrint(4) = "File Name"

        sPrintExtra(0) = "Do Also Print"
        sPrintExtra(1) = "Honor points (4, 3, 2, 1)"
        sPrintExtra(2) = "Statistics"
        sPrintExtra(3) = "Logo in middle of header"
        sPrintExtra(4) = "Makeable and optimum contracts"

        sButtonName(0) = "Size/cm W*H"
        sButtonName(1) = "18.0*18.0"
        sButtonName(2) = "18.0*13.5"
        sButtonName(3) = "14.0*9.00"
        sButtonName(4) = "9.00*9.00"
        sButtonName(5) = "9.00*9.00"
        sButtonName(6) = "9.70*6.80"
        sButtonName(7) = "9.00*6.00"
        sButtonName(8) = "7.00*6.00"
        sButtonName(9) = "6.00*5.60"
        sButtonName(10) = "6.00*5.60"
        sButtonName(11) = "7.00*4.50"
        sButtonName(12) = "6.00*4.70"
        sButtonName(13) = "5.60*4.50"
        sButtonName(14) = "5.60*4.50"
        sButtonName(15) = "4.50*4.50"
        sButtonName(16) = "4.80*3.80"
        sButtonName(17) = "4.80*3.40"
        sButtonName(iButtonAmount) = "3.90*3.80"

        sButtonExplanation(0) = "Deals"
        sButtonExplanation(1) = "1"
        sButtonExplanation(2) = "2"
        sButtonExplanation(3) = "4"
        sButtonExplanation(4) = "6"
        sButtonExplanation(5) = "6"
        sButtonExplanation(6) = "8"
        sButtonExplanation(7) = "9"
        sButtonExplanation(8) = "12"
        sButtonExplanation(9) = "15"
        sButtonExplanation(10) = "15"
        sButtonExplanation(11) = "16"
        sButtonExplanation(12) = "18"
        sButtonExplanation(13) = "20"
        sButtonExplanation(14) = "24"
        sButtonExplanation(15) = "24"
        sButtonExplanation(16) = "28"
        sButtonExplanation(17) = "32"
        sButtonExplanation(iButtonAmount) = "35"

        sButtonAspect(0) = "Orientation"
        sButtonAspect(1) = "Portrait"
        sButtonAspect(2) = "Portrait"
        sButtonAspect(3) = "Landscape"
        sButtonAspect(4) = "Landscape"
        sButtonAspect(5) = "Portrait"
        sButtonAspect(6) = "Portrait"
        sButtonAspect(7) = "Landscape"
        sButtonAspect(8) = "Landscape"
        sButtonAspect(9) = "Landscape"
        sButtonAspect(10) = "Portrait"
        sButtonAspect(11) = "Landscape"
        sButtonAspect(12) = "Portrait"
        sButtonAspect(13) = "Landscape"
        sButtonAspect(14) = "Landscape"
        sButtonAspect(15) = "Portrait"
        sButtonAspect(16) = "Portrait"
        sButtonAspect(17) = "Portrait"
        sButtonAspect(iButtonAmount) = "Portrait"
        Return True
    End Function
    ''' <summary>
    ''' Adds the progress bar, Load PBN, Make pdf and the info label as Me.Controls 0 to 3, in that
    ''' order. Other code casts these indexes directly.
    ''' </summary>
    Private Function fMkFrameCommandButtons(bDBg As Boolean) As Boolean
        Debug.WriteLineIf(bDBg, "fMkFrameCommandButtons")
        Dim oButMake As New Button, oButLoad As New Button, oProgress As New ProgressBar, olbl As New Label
        On Error GoTo 0
        oProgress.Location = New Point(12, 513)
        oProgress.Height = 12
        oProgress.Width = 854
        ' The range here is 1 to 99; fGenerateMakeable sets the maximum to the deal count.
        oProgress.Minimum = 1
        oProgress.Maximum = 99
        oProgress.Name = "prgProgress"
        oProgress.Visible = False
        oProgress.Show()
        Controls.Add(oProgress)

        oButLoad.Location = New Point(586, 383)
        oButLoad.Height = 97
        oButLoad.Width = 135
        oButLoad.Font = New Font("Arial Black", 18)
        oButLoad.Text = "Load PBN"
        oButLoad.Name = "cmd_Load_PBN"
        oButLoad.Show()
        Controls.Add(oButLoad)
        AddHandler oButLoad.Click, AddressOf subLoadPBN

        oButMake.Location = New Point(731, 383)
        oButMake.Height = 97
        oButMake.Width = 135
        oButMake.Font = New Font("Arial Black", 18)
        oButMake.Text = "Make pdf"
        oButMake.Name = "cmd_Make_pdf"
        ' Make pdf starts disabled; fLoadPBN enables it.
        oButMake.Enabled = False
        oButMake.Show()
        Controls.Add(oButMake)
        AddHandler oButMake.Click, AddressOf subMakePdf

        olbl.Location = New Point(12, 490)
        olbl.Height = 22
        olbl.Width = 800
        olbl.Font = New Font("Arial Black", 10)
        olbl.Text = "Calculating Makeable using Bo Haglund's DD-solver"
        olbl.Name = "infolabel"
        olbl.Visible = False
        olbl.Show()
        Controls.Add(olbl)

        Return True
    End Function
    ''' <summary>
    ''' Adds one row per layout to the size group. Row 0 holds only headings; rows 1 to 18 hold a
    ''' radio plus size, deal and orientation labels. Rows are 22 pixels apart, at y = 24 + 2 + 22 ×
    ''' row, so row 3 sits at 92.
    ''' </summary>
    Private Function fPlaceDataButtonsFirstGroup(bdbg As Boolean) As Boolean
        Debug.WriteLineIf(bdbg, "fPlaceDataButtonsFirstGroup")
        On Error GoTo 0
        Dim iYDelta As Integer = 24, iFHe As Integer = 14, iFYDelta As Integer = 0, iFTDisp As Integer = 14,
              iDelta As Integer = 22
        Dim ix As Integer, iii As Integer, iVDelta As Integer, iHDelta As Integer, iTDelta As Integer
        Dim iWidth As Integer = 20
        ' iii numbers every child in the order it is added and becomes its tab index and tag. Row
        ' r's radio gets tag 4r - 1, which subSelectDealsPerPage turns back into r.
        iii = 0
        For ix = 0 To iButtonAmount
            Dim oRadio As New RadioButton, oLab1 As New Label, oLab2 As New Label, oLab3 As New Label
            If ix = 0 Then
                iFYDelta = 0
                iVDelta = -1
                iHDelta = -1
                iTDelta = 3
                oLab3.Width = 90
                oLab2.Width = 90
                oLab1.Width = 100
                oLab1.Height = 25
                oLab2.Height = 25
                oLab3.Height = 25
            Else
                iFYDelta = 2
                iVDelta = 0
                iHDelta = 0
                iTDelta = 0
                oLab3.Width = 70
                oLab2.Width = 80
                oLab1.Width = 92
                oLab1.Height = 20
                oLab2.Height = 20
                oLab3.Height = 20
            End If
            If ix <> 0 Then
                iWidth = 20
                oRadio.Width = iWidth
                ' The radio sits at x 14 on the row's line.
                oRadio.Location = New Point(iFHe, iYDelta + iFYDelta + ix * iDelta)
                oRadio.TabIndex = iii
                oRadio.Text = ""
                oRadio.Tag = iii.ToString
                oRadio.Name = ix
                ' The radios share one container, so checking one clears the others.
                AddHandler oRadio.Click, AddressOf subSelectDealsPerPage
                grSizeSelection.Controls.Add(oRadio)
                iii += 1
            Else
                ' Row 0 has no radio, so its labels move 30 pixels to the left.
                iWidth = -10
            End If
            ' Tag 55 is row 14, checked by default to match the 24L start code.
            If oRadio.Tag = "55" Then iIndexToDealsPerPage = 14 : oRadio.Checked = True
            iFTDisp = 0
            oLab3.TextAlign = ContentAlignment.MiddleRight
            oLab3.Location = New Point(iFHe + iWidth + iFTDisp, iYDelta + iFYDelta + ix * iDelta + iTDelta)
            oLab3.TabIndex = iii
            oLab3.Text = sButtonName(ix)
            iFTDisp = 4
            oLab3.Tag = iii.ToString
            grSizeSelection.Controls.Add(oLab3)
            iii += 1

            oLab1.TextAlign = ContentAlignment.MiddleCenter
            ' The labels follow each other from left to right. For rows 1 and on, the size label
            ' sits at x 34, the deals label at 112 and the orientation label at 208.
            oLab1.Location = New Point(iFHe + oLab3.Width + iWidth + 2 * iFTDisp, iYDelta + iFYDelta + ix * iDelta + iVDelta)
            oLab1.TabIndex = iii
            If ix = 0 Then
                oLab1.Font = New Font("Arial Black", 7)
                oLab2.Font = New Font("Arial Black", 7)
                oLab3.Font = New Font("Arial Black", 7)
            End If

            If ix = 0 Then
                oLab1.Text = sButtonExplanation(ix)
            ElseIf ix = 1 Then
                ' The label reads "1 deal/A4" for row 1 and, for example, "24 deals/A4" for the
                ' others.
                oLab1.Text = sButtonExplanation(ix) & " deal/A4"
            Else
                oLab1.Text = sButtonExplanation(ix) & " deals/A4"
            End If
            oLab1.Tag = iii.ToString
            grSizeSelection.Controls.Add(oLab1)
            iii += 1

            oLab2.TextAlign = ContentAlignment.MiddleLeft
            If ix <> 0 Then
                oLab2.Location = New Point(iFHe + oLab3.Width + oLab1.Width + iWidth + 3 * iFTDisp, iYDelta + iFYDelta + ix * iDelta)
            Else
                oLab2.Location = New Point(iFHe + oLab3.Width + oLab1.Width + iWidth + 3 * iFTDisp + 4, iYDelta + iFYDelta + ix * iDelta + iHDelta)
            End If
            ' This width of 90 replaces the width set above for every row.
            oLab2.Width = 90
            oLab2.TabIndex = iii
            oLab2.Text = sButtonAspect(ix)
            oLab2.Tag = iii.ToString
            grSizeSelection.Controls.Add(oLab2)
            iii += 1
        Next
        Return True
    End Function
    ''' <summary>
    ''' Builds the size group at the left edge and adds it as Me.Controls(4).
    ''' </summary>
    Private Function fMkFrameSizes(bdbg As Boolean) As Boolean
        Debug.WriteLineIf(bdbg, "fMkFrameSizes")
        Const iLen As Integer = 460, iWid As Integer = 310, iX As Integer = 12, iY As Integer = 22
        On Error GoTo 0
        grSizeSelection.Name = "SelectDealsOnPage"
        grSizeSelection.Location = New Point(iX, iY)
        grSizeSelection.FlatStyle = FlatStyle.Standard
        grSizeSelection.Height = iLen
        grSizeSelection.Width = iWid
        grSizeSelection.Text = "Size in cm (W*H), Deals per A4, Orientation"
        bOK = fPlaceDataButtonsFirstGroup(bdbg)
        Me.Controls.Add(grSizeSelection)
        grSizeSelection.Show()

        Return True
    End Function
    ''' <summary>
    ''' Builds the header group, Me.Controls(5). Its children get indexes in adding order: 0 and 1
    ''' are labels; 2 to 5 the upper left, lower left, upper right and lower right text boxes; 6
    ''' add-event; 7 add-date; 8 the JPG button; 9 the date picker. Other methods use these indexes.
    ''' </summary>
    Private Function fMkFrameHeaders(bdbg As Boolean) As Boolean
        Debug.WriteLineIf(bdbg, "fMkFrameHeaders")

        Dim iLen As Integer = 196, iWid As Integer = 532, iX As Integer = 334, iY As Integer = 22, iTxtWid As Integer = 240,
              iVSpace As Integer = 36, iLSp As Integer = 15, ih As Integer = 22, iLWid As Integer = 180,
              iVDisp As Integer = 24, iHDisp As Integer = 24, iTextwidth As Integer = 250, iRowStep As Integer = 18
        On Error GoTo 0
        grHeaderText.Name = "SelectHeaderTexts"
        grHeaderText.Location = New Point(iX, iY)
        grHeaderText.FlatStyle = FlatStyle.Standard
        grHeaderText.Height = iLen
        grHeaderText.Width = iWid
        grHeaderText.Text = sHeaderTexts(0)

        Dim oLab1 As New Label, oTxt1 As New TextBox, oLab2 As New Label, oTxt2 As New TextBox,
            oTxt3 As New TextBox, oTxt4 As New TextBox, oBut1 As New Button, oBut2 As New Button,
            oBut3 As New Button, ocalendar As New DateTimePicker

        oLab1.Location = New Point(iHDisp, iVDisp)
        oTxt1.Location = New Point(iHDisp, iVDisp + iRowStep)
        oLab2.Location = New Point(iHDisp, iVDisp + 3 * iRowStep)
        oTxt2.Location = New Point(iHDisp, iVDisp + 4 * iRowStep)
        oBut2.Location = New Point(iHDisp + iTextwidth, iVDisp - 4)
        oTxt3.Location = New Point(iHDisp + iTextwidth, iVDisp + iRowStep)
        oTxt4.Location = New Point(iHDisp + iTextwidth, iVDisp + 4 * iRowStep)
        oBut3.Location = New Point(iHDisp + iTextwidth, iVDisp - 4 + 3 * iRowStep)
        oBut1.Location = New Point(iHDisp, iVDisp + 7 * iRowStep - 20)
        ocalendar.Location = New Point(iHDisp + iTextwidth, iVDisp + 3 * iRowStep + 52)
        ' Hidden until subAddDate shows it.
        ocalendar.Visible = False
        oTxt1.Width = iTxtWid
        oTxt2.Width = iTxtWid
        oTxt3.Width = iTxtWid
        oTxt4.Width = iTxtWid

        Dim iFot As Integer = 12
        oTxt1.Font = New Font("Courier New", iFot, FontStyle.Bold)
        oTxt2.Font = New Font("Courier New", iFot, FontStyle.Bold)
        oTxt3.Font = New Font("Courier New", iFot, FontStyle.Bold)
        oTxt4.Font = New Font("Courier New", iFot, FontStyle.Bold)
        oBut1.Font = New Font("Arial Black", 12)
        oBut1.Width = iTxtWid
        oBut1.TextAlign = ContentAlignment.MiddleCenter
        oBut1.Enabled = True
        ' Add-event stays disabled until a PBN is loaded.
        oBut2.Enabled = False

        ' The box and button height follows the font size, so size 12 gives 42. iVSpace is
        ' restored afterwards.
        Dim iHtemp As Integer = iVSpace
        If iFot = 9 Then
            iVSpace = 36
        ElseIf iFot = 10 Then
            iVSpace = 38
        ElseIf iFot = 11 Then
            iVSpace = 40
        ElseIf iFot = 12 Then
            iVSpace = 42
        End If
        oTxt1.Height = iVSpace
        oTxt2.Height = iVSpace
        oTxt3.Height = iVSpace
        oTxt4.Height = iVSpace
        oBut1.Height = iVSpace
        iVSpace = iHtemp
        oTxt1.Name = "txtBoxLeftUpper"
        oTxt2.Name = "txtBoxLeftLower"
        oTxt3.Name = "txtBoxRightUpper"
        oTxt4.Name = "txtBoxRightLower"
        oBut1.Name = "btnAddJPG"
        oBut2.Name = "btnAddEvent"
        oBut3.Name = "btnAddDate"
        ocalendar.Name = "dteSelect"
        oLab1.Height = iLSp
        oLab2.Height = iLSp
        oBut2.Height = ih
        oBut3.Height = ih
        oLab1.Width = iLWid
        oLab2.Width = iLWid
        oBut2.Width = iTxtWid
        oBut3.Width = iTxtWid
        oBut1.TextAlign = ContentAlignment.MiddleCenter
        oBut2.TextAlign = ContentAlignment.MiddleLeft
        oBut3.TextAlign = ContentAlignment.MiddleLeft
        oLab1.Text = sHeaderTexts(1)
        oLab2.Text = sHeaderTexts(2)
        oBut2.Text = sHeaderTexts(5)
        oBut3.Text = sHeaderTexts(6)
        oTxt1.Text = sHeaderTexts(7)
        oTxt2.Text = sHeaderTexts(8)
        oTxt3.Text = sHeaderTexts(9)
        oTxt4.Text = sHeaderTexts(10)

        oBut1.Text = sHeaderTexts(11)
        AddHandler oBut2.Click, AddressOf subAddEvent
        AddHandler oBut3.Click, AddressOf subAddDate
        AddHandler oBut1.Click, AddressOf subAddJPG
        ' The picker's ValueChanged event feeds subSelectDate.
        AddHandler ocalendar.ValueChanged, AddressOf subSelectDate
        grHeaderText.Controls.Add(oLab1)
        grHeaderText.Controls.Add(oLab2)
        grHeaderText.Controls.Add(oTxt1)
        grHeaderText.Controls.Add(oTxt2)
        grHeaderText.Controls.Add(oTxt3)
        grHeaderText.Controls.Add(oTxt4)
        grHeaderText.Controls.Add(oBut2)
        grHeaderText.Controls.Add(oBut3)
        grHeaderText.Controls.Add(oBut1)
        grHeaderText.Controls.Add(ocalendar)

        Me.Controls.Add(grHeaderText)
        grHeaderText.Show()
        Return True
    End Function
    ''' <summary>
    ''' Builds the deal-range group, Me.Controls(6). Child 2 is the file-name label, children 4 and
    ''' 5 the first and last deal boxes, and child 6 the large deal-count label.
    ''' </summary>
    Private Function fMkFrameSelectDealsToPrint(bDbg As Boolean) As Boolean
        Debug.WriteLineIf(bDbg, "fMkFrameSelectDealsToPrint")
        Const iLen As Integer = 126, iWid As Integer = 240, iX As Integer = 334, iY As Integer = 235,
            iLSp As Integer = 15, iCwi As Integer = 48
        Dim iLWid As Integer = 70
        Dim ixx As Integer, iTextStartY As Integer = 30, iTextStartX As Integer = 100, iTopSpace As Integer = 30, iHori As Integer = 83, iVerti As Integer = 30
        On Error GoTo 0
        With grDealsToPrint
            .Name = "SelectDeals"
            .Location = New Point(iX, iY)
            .FlatStyle = FlatStyle.Standard
            .Height = iLen
            .Width = iWid
            .Text = sDealsToPrint(0)
        End With
        Dim oLab1 As New Label, oLab2 As New Label,
            oLab3 As New Label, oLab4 As New Label, oLab5 As New Label
        Dim oCboIni As New ComboBox, oCboEnd As New ComboBox

        oLab1.Location = New Point(iTextStartX, iTextStartY)
        oLab2.Location = New Point(iTextStartX, iTextStartY + iTopSpace)
        oLab3.Location = New Point(5, iTextStartY + 2 * iTopSpace + 10)
        oLab4.Location = New Point(5, iTextStartY + iTopSpace + 20)
        oLab5.Location = New Point(5, iTextStartY - 5)
        oLab5.Font = New Font("Arial Black", 24)
        oLab5.Text = ""
        oLab5.Width = 150
        oCboIni.Location = New Point(iTextStartX + iHori, iTextStartY)
        oCboEnd.Location = New Point(iTextStartX + iHori, iTextStartY + iTopSpace)
        oCboIni.Width = iCwi
        oCboEnd.Width = iCwi

        oLab1.Height = iLSp
        oLab2.Height = iLSp
        oLab3.Height = iLSp
        oLab4.Height = iLSp
        oLab5.Height = 4 * iLSp
        oLab1.Width = iLWid
        oLab2.Width = iLWid
        iLWid = 90

        oLab4.Width = iLWid
        iLWid = 230
        oLab3.Width = iLWid

        ' Items 1 to 160 in order, so an item's index plus one is its deal number.
        For ixx = 1 To iMaxdeals
            oCboIni.Items.Add(CType(ixx, String))
            oCboEnd.Items.Add(CType(ixx, String))
        Next

        oCboIni.Name = "cboFirstDeal"
        oCboEnd.Name = "cboLastDeal"
        oLab3.Name = "lblFileNameNoPath"
        oCboIni.SelectedItem = "1"
        ' The default range is 1 to 24. fLoadPBN sets the last deal to the count for files of up
        ' to 48 deals.
        oCboEnd.SelectedItem = "24"
        oLab1.Text = sDealsToPrint(1)
        oLab2.Text = sDealsToPrint(2)
        oLab3.Text = sDealsToPrint(3)
        oLab4.Text = sDealsToPrint(4)
        oLab4.Font = New Font("Arial Black", 8)
        grDealsToPrint.Controls.Add(oLab1)
        grDealsToPrint.Controls.Add(oLab2)
        grDealsToPrint.Controls.Add(oLab3)
        grDealsToPrint.Controls.Add(oLab4)
        grDealsToPrint.Controls.Add(oCboIni)
        grDealsToPrint.Controls.Add(oCboEnd)
        grDealsToPrint.Controls.Add(oLab5)
        Me.Controls.Add(grDealsToPrint)
        grDealsToPrint.Show()
        Return True
    End Function
    ''' <summary>
    ''' Builds the printing-options group, Me.Controls(7). Children 7 to 9 are the suit-symbol
    ''' radios, and children 10 and 11 the bold header and bold deal boxes.
    ''' </summary>
    Private Function fMkFramePrintingOptions(bdbg1 As Boolean) As Boolean
        Debug.WriteLine(bdbg1, "in begin of fMkFramePrintingOptions")
        Dim bdbg2 As Boolean = False
        Const iLen As Integer = 126, iWid As Integer = 280, iX As Integer = 586, iY As Integer = 235,
              iLSp As Integer = 15
        Dim iLWid As Integer = 140
        ' If a bitmap file is missing, New Bitmap throws and the handler returns False before the
        ' group is added. Every later Me.Controls index then moves down by one.
        On Error GoTo L0
        Const iVDisp As Integer = 24, iHDisp As Integer = 24, iHori As Integer = 20, iVerti As Integer = 22
        Dim iLeftMargin As Integer
        iLeftMargin = 150
        With grPrintingOptions
            .Name = "SelectPrintingAttributes"
            .Location = New Point(iX, iY)
            .FlatStyle = FlatStyle.Standard
            .Height = iLen
            .Width = iWid
            .Text = sPrintingOptions(0)
        End With
        Dim oLab1 As New Label, oLab2 As New Label, oLab3 As New Label,
            oLab7 As New Label, oLab4 As New Label, oLab5 As New Label, oLab6 As New Label
        Dim oCheck1 As New CheckBox, oCheck2 As New CheckBox, oRad1 As New RadioButton,
            oRad2 As New RadioButton, oRad3 As New RadioButton

        Dim oImage1 As New PictureBox, oImage2 As New PictureBox, oImage3 As New PictureBox

        oLab1.Location = New Point(iHDisp - 4, iVDisp - 4)
        oRad1.Location = New Point(iHDisp, iVDisp + iVerti - 4)
        oRad2.Location = New Point(iHDisp, iVDisp + 2 * iVerti - 4)
        oRad3.Location = New Point(iHDisp, iVDisp + 3 * iVerti - 4)
        oLab4.Location = New Point(iHDisp + iLeftMargin - 6, iVDisp - 4)
        oLab5.Location = New Point(iHDisp + iHori + iLeftMargin, CInt(iVDisp + 1.5 * iVerti))
        oLab6.Location = New Point(iHDisp + iHori + iLeftMargin, iVDisp + 3 * iVerti)
        oCheck1.Location = New Point(iHDisp + iLeftMargin, CInt(iVDisp + 1.5 * iVerti - 4))
        oCheck2.Location = New Point(iHDisp + iLeftMargin, iVDisp + 3 * iVerti - 4)

        oImage1.Location = New Point(iHDisp + iHori, iVDisp + iVerti)
        oImage2.Location = New Point(iHDisp + iHori, iVDisp + 2 * iVerti)
        oImage3.Location = New Point(iHDisp + iHori, iVDisp + 3 * iVerti)
        Debug.WriteLineIf(bdbg2, "before image 1: " + sCardSymbolFolder + " info")
        oImage1.Image = New Bitmap(sCardSymbolFolder + sPrintingOptions(8))
        Debug.WriteLineIf(bdbg2, "before image 2 ")

        oImage2.Image = New Bitmap(sCardSymbolFolder + sPrintingOptions(9))
        Debug.WriteLineIf(bdbg2, "before image 3")
        oImage3.Image = New Bitmap(sCardSymbolFolder + sPrintingOptions(10))
        oImage1.Size = New Size(55, 16)
        oImage2.Size = New Size(55, 16)
        oImage3.Size = New Size(55, 15)

        oLab1.Font = New Font("Arial Black", 8)
        oLab4.Font = New Font("Arial Black", 8)
        oLab1.Height = iLSp + 4
        oLab4.Height = iLSp + 4
        oLab5.Height = iLSp
        oLab6.Height = iLSp
        oLab1.Width = iLWid
        oLab2.Width = iLWid
        oLab3.Width = iLWid
        oLab7.Width = iLWid
        iLWid = 110
        oLab4.Width = iLWid
        iLWid = 70
        oLab5.Width = iLWid
        oLab6.Width = iLWid
        oLab1.TextAlign = ContentAlignment.MiddleLeft
        oLab4.TextAlign = ContentAlignment.MiddleLeft
        oLab5.TextAlign = ContentAlignment.MiddleLeft
        oLab6.TextAlign = ContentAlignment.MiddleLeft
        oCheck1.Name = "chkBoldHeader"
        oCheck2.Name = "chkBoldDeal"
        oRad1.Name = "bluegreen"
        oRad2.Name = "blackgrey"
        oRad3.Name = "optOutline"
        ' Outline is the default, which matches iSuitSymbol = 3.
        oRad3.Checked = True
        iSuitSymbol = 3
        oRad1.TabIndex = 1
        oRad2.TabIndex = 2
        oRad3.TabIndex = 3
        ' Tags 1 to 3 become iSuitSymbol in subSelectSuitIndex. fReadKludgeINI finds the matching
        ' radio as child iSuitSymbol + 6.
        oRad1.Tag = oRad1.TabIndex.ToString
        oRad2.Tag = oRad2.TabIndex.ToString
        oRad3.Tag = oRad3.TabIndex.ToString
        AddHandler oRad1.Click, AddressOf subSelectSuitIndex
        AddHandler oRad2.Click, AddressOf subSelectSuitIndex
        AddHandler oRad3.Click, AddressOf subSelectSuitIndex
        oLab1.Text = sPrintingOptions(1)
        oLab4.Text = sPrintingOptions(5)
        oLab5.Text = sPrintingOptions(6)
        oLab6.Text = sPrintingOptions(7)

        grPrintingOptions.Controls.Add(oLab1)
        grPrintingOptions.Controls.Add(oLab4)
        grPrintingOptions.Controls.Add(oLab5)
        grPrintingOptions.Controls.Add(oLab6)
        grPrintingOptions.Controls.Add(oImage1)
        grPrintingOptions.Controls.Add(oImage2)
        grPrintingOptions.Controls.Add(oImage3)
        grPrintingOptions.Controls.Add(oRad1)
        grPrintingOptions.Controls.Add(oRad2)
        grPrintingOptions.Controls.Add(oRad3)
        grPrintingOptions.Controls.Add(oCheck1)
        grPrintingOptions.Controls.Add(oCheck2)
        Me.Controls.Add(grPrintingOptions)
        grPrintingOptions.Show()
        Return True
L0:
        Debug.WriteLineIf(1 = 1, "error in 'fMkFramePrintingOptions'")
    End Function
    ''' <summary>
    ''' Builds the extra-print group, Me.Controls(8). Children 0 to 3 are labels, and 4 to 7 the
    ''' honor points, statistics, logo and makeable boxes.
    ''' </summary>
    Private Function fMkFrameDoAlsoPrint(bdbg As Boolean) As Boolean
        Debug.WriteLineIf(bdbg, "fMkFrameDoAlsoPrint")
        Const iLen As Integer = 105, iWid As Integer = 240, iX As Integer = 334, iY As Integer = 377,
            iLSp As Integer = 15, iLWid As Integer = 170
        Const iVDisp As Integer = 20, iHDisp As Integer = 24, iHori As Integer = 20, iLeftMargin As Integer = 0, iVerti As Integer = 20
        On Error GoTo 0
        With grPrintExtra
            .Name = "SelectExtraPrinting"
            .Location = New Point(iX, iY)
            .FlatStyle = FlatStyle.Standard
            .Height = iLen
            .Width = iWid
            .Text = sPrintExtra(0)
        End With
        Dim oLab1 As New Label, oLab2 As New Label, oLab3 As New Label, oLab4 As New Label
        Dim oCheck1 As New CheckBox, oCheck2 As New CheckBox, oCheck3 As New CheckBox, oCheck4 As New CheckBox

        oLab1.Location = New Point(iHDisp + iHori + iLeftMargin, iVDisp)
        oLab2.Location = New Point(iHDisp + iHori + iLeftMargin, iVDisp + iVerti)
        oLab3.Location = New Point(iHDisp + iHori + iLeftMargin, iVDisp + 2 * iVerti)
        oLab4.Location = New Point(iHDisp + iHori + iLeftMargin, iVDisp + 3 * iVerti)
        oCheck1.Location = New Point(iHDisp, iVDisp - 4)
        oCheck2.Location = New Point(iHDisp, iVDisp + 1 * iVerti - 4)
        oCheck3.Location = New Point(iHDisp, iVDisp + 2 * iVerti - 4)
        oCheck4.Location = New Point(iHDisp, iVDisp + 3 * iVerti - 4)

        oLab1.Height = iLSp
        oLab2.Height = iLSp
        oLab3.Height = iLSp
        oLab4.Height = iLSp
        oLab1.Width = iLWid
        oLab2.Width = iLWid
        oLab3.Width = iLWid
        oLab4.Width = iLWid
        oLab1.TextAlign = ContentAlignment.MiddleLeft
        oLab2.TextAlign = ContentAlignment.MiddleLeft
        oLab3.TextAlign = ContentAlignment.MiddleLeft
        oLab4.TextAlign = ContentAlignment.MiddleLeft
        oCheck1.Name = "chkHonorPoints"
        oCheck2.Name = "chkStatistics"
        oCheck3.Name = "chkLOGO"
        oCheck4.Name = "chkMakeable"
        oCheck1.Checked = True
        oCheck3.Checked = True
        oCheck4.Checked = True

        AddHandler oCheck1.Click, AddressOf subHonorPoints
        AddHandler oCheck2.Click, AddressOf subStatistics
        ' The logo box shows or hides the JPG button at once. subMakePdf reads the states of the
        ' other boxes when it runs.
        AddHandler oCheck3.Click, AddressOf subLOGO
        AddHandler oCheck4.Click, AddressOf subMakeable
        oLab1.Text = sPrintExtra(1)
        oLab2.Text = sPrintExtra(2)
        oLab3.Text = sPrintExtra(3)
        oLab4.Text = sPrintExtra(4)

        grPrintExtra.Controls.Add(oLab1)
        grPrintExtra.Controls.Add(oLab2)
        grPrintExtra.Controls.Add(oLab3)
        grPrintExtra.Controls.Add(oLab4)
        grPrintExtra.Controls.Add(oCheck1)
        grPrintExtra.Controls.Add(oCheck2)
        grPrintExtra.Controls.Add(oCheck3)
        grPrintExtra.Controls.Add(oCheck4)
        Me.Controls.Add(grPrintExtra)
        grPrintExtra.Show()
        Return True
    End Function
    ''' <summary>
    ''' Solves every loaded deal and fills sMakeableAll, one column per deal. For each deal it turns
    ''' the PBN text into suit masks and checks that every suit's masks add up to a full suit. It
    ''' then passes the table to DDSCOMWrapper and spreads the 5×4 result into the KBL line
    ''' template.
    ''' </summary>
    Public Function fGenerateMakeable(bdbg As Boolean) As Boolean
        On Error GoTo L0
        Dim ii As Integer
        Dim myProgress As ProgressBar, iDDSCode As Integer

        Dim aSuitSum(3) As Integer

        myProgress = CType(Me.Controls(0), ProgressBar)
        myProgress.Visible = True
        ' The bar counts deals; its Minimum of 1 comes from fMkFrameCommandButtons.
        myProgress.Maximum = iPBNdealsInFile
        ' Pieces 0 to 61 by deals 0 to count. Column 0 stays empty.
        ReDim sMakeableAll(iMKBL, iPBNdealsInFile)
        Debug.WriteLineIf(bdbg, "sMakeableAll(iMKBL, iPBNdealsInFile) " + iMKBL.ToString + "  " + iPBNdealsInFile.ToString)

        Dim iRow As Integer, iCol As Integer

        Dim myMakeableResult(4, 3) As Integer

        For ii = 1 To iPBNdealsInFile

            Debug.WriteLineIf(bdbg, sMakeableAll, "deal to check: " + sPBNdeals(ii))

            myProgress.Value = ii

            myProgress.Refresh()

            ' fMakePBNtoArray returns the shared InternalTableDeal, so its table is copied into
            ' deal before the next call.
            TableDealForWrapper = fMakePBNtoArray(sPBNdeals(ii), True)
            Debug.WriteLineIf(bdbg, "after TableDealForWrapper: " + ii.ToString)
            ' deal(hand, suit) takes a copy of the masks. A suit summed over the four hands gives
            ' 4 + 8 + … + 16384 = 32764 when its 13 cards are each dealt once. A different sum
            ' shows a missing or doubled card and is only printed to debug output.
            For iCol = 0 To 3
                aSuitSum(iCol) = 0
                For iRow = 0 To 3
                    deal(iRow, iCol) = TableDealForWrapper.deal(iRow, iCol)
                    aSuitSum(iCol) += TableDealForWrapper.deal(iRow, iCol)
                Next
                If aSuitSum(iCol) <> 32764 Then Debug.Print("Error in PBN file: " + aSuitSum(iCol).ToString + " <>32764 for deal " + vbNewLine + sPBNdeals(ii))

            Next

            Debug.WriteLineIf(bdbg, "before ddscomwrapper : " + ii.ToString)

            ' A new wrapper object is made for each deal.
            Dim myDDSWrapper As New DDSCOMWrapper

            Debug.WriteLineIf(bdbg, "after ddscomwrapper : " + ii.ToString)

            ' The wrapper gets deal and myMakeableResult, whose values are read below. A return
            ' code other than 1 is logged with the text at sDDSError(-code), so -4 gives
            ' "Duplicated cards".
            iDDSCode = myDDSWrapper.CalculateDeal(deal, myMakeableResult)

            Debug.WriteLineIf(bdbg, "after wrapper error code")

            If iDDSCode <> 1 Then
                Debug.WriteLineIf(bdbg, "ii: " + ii.ToString + " probably error error : " + iDDSCode.ToString)
                Debug.WriteLineIf(bdbg, "Bo Haglund tells: " + sDDSError(-iDDSCode))
            End If

            ' Result rows 0 to 3 go to the groups headed S, H, D and C (pieces 24, 34, 44 and 54
            ' onward), and row 4 to the group headed N (piece 14 onward). Within a group, column 0
            ' goes to offset 0, column 2 to offset 2, column 1 to offset 4 and column 3 to offset
            ' 6. These sit under the N, S, E and W headings at pieces 4, 6, 8 and 10. For example,
            ' row 1, column 1 lands at 24 + 10 + 4 = 38.
            For iRow = 0 To 4
                For iCol = 0 To 3
                    If iRow < 4 Then
                        If iCol = 0 Then
                            sMakeableOne(24 + 10 * iRow) = myMakeableResult(iRow, iCol).ToString
                        ElseIf iCol = 1 Then
                            sMakeableOne(24 + 10 * iRow + 4) = myMakeableResult(iRow, iCol).ToString
                        ElseIf iCol = 2 Then
                            sMakeableOne(24 + 10 * iRow + 2) = myMakeableResult(iRow, iCol).ToString
                        ElseIf iCol = 3 Then
                            sMakeableOne(24 + 10 * iRow + 6) = myMakeableResult(iRow, iCol).ToString
                        End If
                    ElseIf iRow = 4 Then
                        If iCol = 0 Then
                            sMakeableOne(14) = myMakeableResult(iRow, iCol).ToString
                        ElseIf iCol = 1 Then
                            sMakeableOne(18) = myMakeableResult(iRow, iCol).ToString
                        ElseIf iCol = 2 Then
                            sMakeableOne(16) = myMakeableResult(iRow, iCol).ToString
                        ElseIf iCol = 3 Then
                            sMakeableOne(20) = myMakeableResult(iRow, iCol).ToString
                        End If
                    End If
                Next
            Next

            ' All 20 value pieces are written for every deal, so nothing carries over from the
            ' previous deal. Piece 0 is then set to the deal number.
            For iRow = 0 To iMKBL
                sMakeableAll(iRow, ii) = sMakeableOne(iRow)
            Next
            sMakeableAll(0, ii) = ii.ToString

        Next
        Return True
' A runtime error returns False, and no KBL gets written.
L0:
        Debug.WriteLine("some error in  fGenerateMakeable")
    End Function

    ''' <summary>
    ''' Builds the rank table for fMakePBNtoArray. Ranks 2 to 9, T, J, Q, K and A sit at indexes 2
    ''' to 14, each worth twice the one below, from 4 up to 16384. A suit's mask is the sum of its
    ''' cards' values: AKQ gives 16384 + 8192 + 4096 = 28672, and a full suit gives 32764, which
    ''' fits a UShort.
    ''' </summary>
    Public Function fInitializeForCards(bdbg As Boolean) As Boolean
        Debug.WriteLineIf(bdbg, "fInitializeForCards")
        Dim iValCtrl As Integer = 4, ii As Integer, iSum As Integer
        iSum = 0
        For ii = 0 To 15
            If ii <= 1 Then
                iValue(ii) = 0
                sCard(ii) = ""
            ElseIf ii = 2 Then
                iValue(ii) = iValCtrl
                ' The Integer is stored as its digit text, so index 2 holds "2".
                sCard(ii) = ii
            ElseIf ii = 3 Then
                iValue(ii) = 2 * iValue(2)
                sCard(ii) = ii
            ElseIf ii = 4 Then
                iValue(ii) = 2 * iValue(3)
                sCard(ii) = ii
            ElseIf ii = 5 Then
                iValue(ii) = 2 * iValue(4)
                sCard(ii) = ii
            ElseIf ii = 6 Then
                iValue(ii) = 2 * iValue(5)
                sCard(ii) = ii
            ElseIf ii = 7 Then
                iValue(ii) = 2 * iValue(6)
                sCard(ii) = ii
            ElseIf ii = 8 Then
                iValue(ii) = 2 * iValue(7)
                sCard(ii) = ii
            ElseIf ii = 9 Then
                iValue(ii) = 2 * iValue(8)
                sCard(ii) = ii
            ElseIf ii = 10 Then
                iValue(ii) = 2 * iValue(9)
                sCard(ii) = "T"
            ElseIf ii = 11 Then
                iValue(ii) = 2 * iValue(10)
                sCard(ii) = "J"
            ElseIf ii = 12 Then
                iValue(ii) = 2 * iValue(11)
                sCard(ii) = "Q"
            ElseIf ii = 13 Then
                iValue(ii) = 2 * iValue(12)
                sCard(ii) = "K"
            ElseIf ii = 14 Then
                iValue(ii) = 2 * iValue(13)
                sCard(ii) = "A"
            Else
                iValue(ii) = 0
                sCard(ii) = ""
            End If
        Next ii
        iValue(15) = 0
        sCard(15) = ""
        iSum = 0
        For ii = 0 To 15
            iSum = iSum + iValue(ii)
        Next
        Return True

    End Function
    ''' <summary>
    ''' Turns one deal string such as N:... into a 4×4 table of suit masks. The four hands are first
    ''' rotated so that the table starts with North. Then the four dot-separated suits of each hand
    ''' are summed through the rank table.
    ''' </summary>
    Public Function fMakePBNtoArray(sPBN As String, bDbg As Boolean) As modelddTableDeal
        Debug.WriteLineIf(bDbg, "fMakePBNtoArray")
        Dim s1 As String, ii As Integer, ij As Integer, ix As Integer
        Dim sPBNar() As String, sCol() As String

        On Error GoTo L0
        s1 = sPBN.Substring(0, 1)
        ij = InStr(sHand, s1) - 1
        ' After the two-character prefix such as "N:", a full deal is 67 characters. That is four
        ' hands of 13 cards plus 3 suit dots each (16), joined by 3 spaces. ij is the 0-based
        ' position of the first hand's letter in sHand ("NESW").
        sPBNar = sPBN.Substring(2, 67).Split(" "c)
        ' Hand k of the rotated text is sPBNar((k + 4 - ij) Mod 4). For an E: deal (ij = 1), North
        ' is sPBNar(3), the fourth hand listed, and East is sPBNar(0). The N: added here is cut
        ' off again by Substring(2, 67).
        sPBN = ("N:" + sPBNar((4 - ij) Mod 4) + " " + sPBNar((5 - ij) Mod 4) + " " + sPBNar((6 - ij) Mod 4) + " " +
            sPBNar((7 - ij) Mod 4)).Substring(2, 67)

        sPBNar = sPBN.Split(" "c)
        ' The same InternalTableDeal is refilled and returned on each call.
        ReDim InternalTableDeal.deal(3, 3)
        For ii = 0 To 3
            sCol = sPBNar(ii).Split("."c)
            For ij = 0 To 3
                Dim iLastCard As Integer = Len(sCol(ij)) - 1, iTot As UShort = 0, iC As Char
                For ix = 0 To iLastCard
                    ' Each card character is upper-cased and compared with all 16 sCard entries,
                    ' so an unknown character adds nothing. A void suit, whose text is empty,
                    ' gives 0.
                    iC = CType(sCol(ij).Substring(ix, 1).ToUpper, Char)
                    For ixy As Integer = 0 To 15
                        If iC = sCard(ixy) Then iTot += iValue(ixy)
                    Next
                Next ix
                InternalTableDeal.deal(ii, ij) = iTot
            Next
        Next ii
        Return InternalTableDeal
' A runtime error, such as from a string shorter than 69 characters, returns a default structure
' whose deal array is Nothing.
L0:
        Debug.WriteLine("error in function fmakePBNto array")
    End Function
    ''' <summary>
    ''' Makes the folder \BOS with DupSoft, Events and Other_programs, plus
    ''' Other_programs\aux_files. They go on the data drive, or on the executable's drive while
    ''' sDataDrive is empty. It sets the aux folder and aux logo paths. It then copies the print
    ''' program, gsdll32.dll, dds.dll and HandprintJPG.exe from the executable's folder when they
    ''' are missing there, with a message for a file found in neither place.
    ''' </summary>
    Private Function fCreateStandardBOSfolders(bdbg As Boolean) As Boolean
        On Error GoTo L0

        Dim s_exeold As String = "", sddsllscurrent As String = "", sdriveBosnew As String = ""
        fCreateStandardBOSfolders = False
        Debug.WriteLineIf(bdbg, "beginning of fCreateStandardBOSfolders")
        If sDataDrive <> "" Then
            Debug.WriteLineIf(bdbg, "sDataDrive: " & sDataDrive)

            sdriveBosnew = sDataDrive

        Else
            Debug.WriteLineIf(bdbg, "My.Application.Info.DirectoryPath= " & My.Application.Info.DirectoryPath)

            sdriveBosnew = My.Application.Info.DirectoryPath.Substring(0, 2)

            Debug.WriteLineIf(bdbg, "in else create standard BOS sDataDrive: --->" + sDataDrive + "<--")
        End If
        Debug.WriteLineIf(bdbg, "the drive is: " + sdriveBosnew)
        sDirectory = sdriveBosnew & "\BOS"
        Debug.WriteLineIf(bdbg, "the directory is: " + sDirectory)
        If Not Directory.Exists(sDirectory) Then Directory.CreateDirectory(sDirectory)
        sDirectory = sdriveBosnew & "\BOS\DupSoft\"
        If Not Directory.Exists(sDirectory) Then Directory.CreateDirectory(sDirectory)
        sDirectory = sdriveBosnew & "\BOS\Events\"
        If Not Directory.Exists(sDirectory) Then Directory.CreateDirectory(sDirectory)
        sDirectory = sdriveBosnew & "\BOS\Other_programs\"
        If Not Directory.Exists(sDirectory) Then Directory.CreateDirectory(sDirectory)
        ' Other_programs is the program folder; the JPG dialog in subAddJPG starts there too.
        sFolderForKGBsProgramsWithDrive = sDirectory
        ' The Other_programs path already ends with a backslash, so Replace folds the doubled
        ' separator that the join creates.
        sAuxFilesFolder = sFolderForKGBsProgramsWithDrive + "\aux_files\"
        sAuxFilesFolder = sAuxFilesFolder.Replace("\\", "\")
        If Not Directory.Exists(sAuxFilesFolder) Then Directory.CreateDirectory(sAuxFilesFolder)
        ' The aux logo myLogo.jpg is the standard logo that fChangeAndCopyJPG copies into events.
        sJPGdriveFolderFileAux = sFolderForKGBsProgramsWithDrive + "\aux_files\myLogo.jpg"
        sJPGdriveFolderFileAux = sJPGdriveFolderFileAux.Replace("\\", "\")
        s_exeold = Application.StartupPath & "\"
        If Not File.Exists(sFolderForKGBsProgramsWithDrive + sHPexe) Then
            If File.Exists(s_exeold + sHPexe) Then
                FileCopy(s_exeold + sHPexe, sFolderForKGBsProgramsWithDrive + sHPexe)
            Else
                MsgBox("Handprint HandprintPBN.exe was not found in" & vbNewLine & s_exeold + sHPexe, vbCritical, "missing file")
            End If
        End If
        If Not File.Exists(sFolderForKGBsProgramsWithDrive + "gsdll32.dll") Then
            If File.Exists(s_exeold + "gsdll32.dll") Then
                FileCopy(s_exeold + "gsdll32.dll", sFolderForKGBsProgramsWithDrive + "gsdll32.dll")
            Else
                ' Without a 32-bit file, gsdll64.dll is copied instead. The message appears only
                ' when both files are missing.
                If File.Exists(s_exeold + "gsdll64.dll") Then
                    FileCopy(s_exeold + "gsdll64.dll", sFolderForKGBsProgramsWithDrive + "gsdll64.dll")
                Else
                    MsgBox("Ghostscript gsdll32.dll was not found in" + vbNewLine + s_exeold + "gsdll32.dll", vbCritical, "missing file")
                End If
            End If
        End If
        ' dds.dll is copied both to Other_programs and to aux_files; only the aux_files copy is
        ' checked for.
        sddsllscurrent = sFolderForKGBsProgramsWithDrive + "\aux_files\dds.dll"
        sDDsolverDLLwithFolderAndDrive = sddsllscurrent.Replace("\\", "\")
        If Not File.Exists(sDDsolverDLLwithFolderAndDrive) Then
            If File.Exists(s_exeold + "dds.dll") Then
                FileCopy(s_exeold + "dds.dll", sFolderForKGBsProgramsWithDrive + "dds.dll")
                FileCopy(s_exeold + "dds.dll", sDDsolverDLLwithFolderAndDrive)
            Else
                MsgBox("Double dummy solver dds.dll was not found in" & vbNewLine & s_exeold + "dds.dll" & vbNewLine & " and neither as" & vbNewLine & sDDsolverDLLwithFolderAndDrive, vbCritical, "missing file")
            End If
        End If
        If Not File.Exists(sFolderForKGBsProgramsWithDrive + sJPGexe) Then
            If File.Exists(s_exeold + sJPGexe) Then
                FileCopy(s_exeold + sJPGexe, sFolderForKGBsProgramsWithDrive + sJPGexe)
            Else
                MsgBox("JPG converter HandprintJPG.exe was not found in" & vbNewLine & s_exeold + sJPGexe, vbCritical, "missing file")
            End If

        End If
        fCreateStandardBOSfolders = True
        Debug.WriteLineIf(bdbg, "'fCreateStandardBOSfolders' run correctly to end ")
        Exit Function
' An error gives False and a debug line.
L0:
        Debug.WriteLineIf(bdbg, "error in  fCreateStandardBOSfolders")
    End Function
    ''' <summary>
    ''' Creates &lt;sDataDrive&gt;\BOS\Events\&lt;event&gt; with its DATA and DUMP folders. It sets
    ''' sDataFolder, sDumpFolder and the event JPG path &lt;event&gt;&lt;session&gt;.jpg. With an
    ''' empty sDataDrive, the paths start at the root of the current drive.
    ''' </summary>
    Private Function fAddEventFolders() As Boolean
        Dim sAddDrive As String = sDataDrive, sAddDirectory As String
        sAddDirectory = sAddDrive & "\BOS\Events\" & sEventName
        If Not Directory.Exists(sAddDirectory) Then Directory.CreateDirectory(sAddDirectory)
        sDataFolder = sAddDrive & "\BOS\Events\" & sEventName & "\DATA\"
        If Not Directory.Exists(sDataFolder) Then Directory.CreateDirectory(sDataFolder)
        sDumpFolder = sAddDrive & "\BOS\Events\" & sEventName & "\DUMP\"
        If Not Directory.Exists(sDumpFolder) Then Directory.CreateDirectory(sDumpFolder)
        sJPGdriveFolderFileInEvent = sDataFolder & sEventName & sSession & ".jpg"
        fAddEventFolders = True
    End Function
    ''' <summary>
    ''' Deletes the event's PBN, its backup, KBL, JPG and DLM files, then its folders.
    ''' </summary>
    Private Function fDeleteEventFolders() As Boolean
        Dim sAddDrive As String = sDataDrive, sAddDirectory As String
        If File.Exists(sPBNdriveFolderFileInEvent) Then File.Delete(sPBNdriveFolderFileInEvent)
        If File.Exists(sKBLdriveFolderFileInEvent) Then File.Delete(sKBLdriveFolderFileInEvent)
        If File.Exists(sJPGdriveFolderFileInEvent) Then File.Delete(sJPGdriveFolderFileInEvent)
        If File.Exists(sDLMdriveFolderFileInEvent) Then File.Delete(sDLMdriveFolderFileInEvent)
        If File.Exists(sPBNdriveFolderFileInEventBU) Then File.Delete(sPBNdriveFolderFileInEventBU)

        sAddDirectory = sAddDrive & "\BOS\Events\" & sEventName
        sDataFolder = sAddDrive & "\BOS\Events\" & sEventName & "\DATA\"
        sDumpFolder = sAddDrive & "\BOS\Events\" & sEventName & "\DUMP\"
        ' Directory.Delete without recursion needs an empty folder, so the five known files are
        ' deleted first. Any other file left in DATA or DUMP, or a non-empty event folder, makes
        ' it throw.
        If Directory.Exists(sDataFolder) Then Directory.Delete(sDataFolder)
        If Directory.Exists(sDumpFolder) Then Directory.Delete(sDumpFolder)
        If Directory.Exists(sAddDirectory) Then Directory.Delete(sAddDirectory)
        fDeleteEventFolders = True
    End Function
    ''' <summary>
    ''' Writes the print settings as PrintPBNdata.ini in the event's DATA folder and in aux_files. A
    ''' third copy goes to the program folder when fReadKludgeINI last read from there. The DATA
    ''' copy is the one passed to the print program; the aux copy lets fReadKludgeINI restore
    ''' settings for a new event. Any error returns False.
    ''' </summary>
    Private Function fWriteKludgeINI(sCaller As String, bDebugWKI As Boolean) As Boolean
        Dim iLoc As Integer, sMem As String
        On Error GoTo L0

        Dim sInifileName1 As String = sDataFolder & sPrintIniName
        If File.Exists(sInifileName1) Then File.Delete(sInifileName1)
        ' CreateNew throws if the file exists, so the file is deleted first.
        Dim fs As New FileStream(sInifileName1, FileMode.CreateNew, FileAccess.Write)

        ' Each line is written as key = value with CRLF line ends. fReadKludgeINI relies on the
        ' space after = and on those line ends.
        Using sw As New StreamWriter(fs) With {.NewLine = vbNewLine}
            Debug.WriteLineIf(bDebugWKI, "write first file " + sInifileName1)
            sw.WriteLine(";")
            sw.WriteLine("[PrintHeaderTags]")
            sw.WriteLine("FirstRowLeft = " & sFirstRowLeft)
            sw.WriteLine("FirstRowRight = " & sFirstRowRight)
            sw.WriteLine("SecondRowLeft = " & sSecondRowLeft)
            sw.WriteLine("SecondRowRight = " & sSecondRowRight)
            sw.WriteLine("FilePath = " & sDataFolder)
            sw.WriteLine("FileNameBody = " & sEventName & sSession)
            If bPrintLogo Then
                sw.WriteLine("JPGfile = " & sJPGdriveFolderFileInEvent)
            Else
                ' With the logo off, the value is two quote characters rather than nothing.
                sw.WriteLine("JPGfile = " + """""")
            End If
            sw.WriteLine("MakeableFile = " & sKBLdriveFolderFileInEvent)
            sw.WriteLine("GSdllAddress")
            sw.WriteLine("AddToHeader = 0")
            sw.WriteLine("")
            sw.WriteLine("[DealNumberTags]")
            ' Both counts are last - first + 1, so deals 1 to 24 give 24.
            sw.WriteLine("DealsGenerated = " & (CType(iLastDealToPrint, Double) - CType(iFirstDealToPrint, Double) + 1).ToString)
            sw.WriteLine("FirstDealGenerated = " & iFirstDealToPrint.ToString)
            sw.WriteLine("LastDealGenerated = " & iLastDealToPrint.ToString)
            sw.WriteLine("FirstDealToPrint = " & iFirstDealToPrint.ToString)
            sw.WriteLine("LastDealToPrint = " & iLastDealToPrint.ToString)
            sw.WriteLine("PrintAmount = " & (CType(iLastDealToPrint, Double) - CType(iFirstDealToPrint, Double) + 1).ToString)
            sw.WriteLine("CopyToDesktop = No")
            sw.WriteLine("UseInternetForHelp = No")
            sw.WriteLine("")
            sw.WriteLine("[LayoutTags]")
            sw.WriteLine("LandscapeMode = " & sLandscape)
            ' UserSettings is the page code from subSelectDealsPerPage, for example 24L.
            sw.WriteLine("UserSettings = " & sDealsPerPageInfoToHandPrint)
            sMem = CType(IIf(bHonorPointsChecked, "Yes", "No"), String)
            sw.WriteLine("PrintHPpoints = " & sMem)
            sMem = CType(IIf(bMakeableChecked, "Yes", "No"), String)
            sw.WriteLine("PrintMakeable = " & sMem)
            sMem = CType(IIf(bStatisiticsChecked, "Yes", "No"), String)
            sw.WriteLine("PrintStatistics = " & sMem)
            sMem = CType(IIf(bPrintLogo, "Yes", "No"), String)
            sw.WriteLine("PrintLogo = " & sMem)
            ' iSuitSymbol 3 is written as optColor3; fReadKludgeINI reads back the digit after
            ' optColor.
            sw.WriteLine("SuitSymbol = " & "optColor" & iSuitSymbol.ToString)
            sw.WriteLine("CurtainDoubleSided = No")
            sw.WriteLine("MaxPerPage = " & iMaxPerPage.ToString)
            ' Bold header adds 1 and bold cards add 2, so both give 3. fReadKludgeINI splits the
            ' value again with Select Case.
            iLoc = CInt(IIf(bBoldHeader, 1, 0))
            iLoc += IIf(bBoldCards, 2, 0)
            sw.WriteLine("BoldCardHead = " + iLoc.ToString)
            sw.WriteLine("FolderToDesktop = No")
            sw.Flush()

            sw.Close()
            sw.Dispose()
        End Using

        ' Second copy with the same content, in aux_files.
        Dim sInifileName2 As String = sAuxFilesFolder & sPrintIniName
        If File.Exists(sInifileName2) Then File.Delete(sInifileName2)
        Dim fs2 As New FileStream(sInifileName2, FileMode.CreateNew, FileAccess.Write)

        Using sw As New StreamWriter(fs2) With {.NewLine = vbNewLine}
            Debug.WriteLineIf(bDebugWKI, "write second file " + sInifileName2)
            sw.WriteLine(";")
            sw.WriteLine("[PrintHeaderTags]")
            sw.WriteLine("FirstRowLeft = " & sFirstRowLeft)
            sw.WriteLine("FirstRowRight = " & sFirstRowRight)
            sw.WriteLine("SecondRowLeft = " & sSecondRowLeft)
            sw.WriteLine("SecondRowRight = " & sSecondRowRight)
            sw.WriteLine("FilePath = " & sDataFolder)
            sw.WriteLine("FileNameBody = " & sEventName & sSession)
            If bPrintLogo Then
                sw.WriteLine("JPGfile = " & sJPGdriveFolderFileInEvent)
            Else
                sw.WriteLine("JPGfile = " + """""")
            End If
            sw.WriteLine("MakeableFile = " & sKBLdriveFolderFileInEvent)
            sw.WriteLine("GSdllAddress")
            sw.WriteLine("AddToHeader = 0")
            sw.WriteLine("")
            sw.WriteLine("[DealNumberTags]")
            sw.WriteLine("DealsGenerated = " & (CType(iLastDealToPrint, Double) - CType(iFirstDealToPrint, Double) + 1).ToString)
            sw.WriteLine("FirstDealGenerated = " & iFirstDealToPrint.ToString)
            sw.WriteLine("LastDealGenerated = " & iLastDealToPrint.ToString)
            sw.WriteLine("FirstDealToPrint = " & iFirstDealToPrint.ToString)
            sw.WriteLine("LastDealToPrint = " & iLastDealToPrint.ToString)
            sw.WriteLine("PrintAmount = " & (CType(iLastDealToPrint, Double) - CType(iFirstDealToPrint, Double) + 1).ToString)
            sw.WriteLine("CopyToDesktop = No")
            sw.WriteLine("UseInternetForHelp = No")
            sw.WriteLine("")
            sw.WriteLine("[LayoutTags]")
            sw.WriteLine("LandscapeMode = " & sLandscape)
            sw.WriteLine("UserSettings = " & sDealsPerPageInfoToHandPrint)
            sMem = CType(IIf(bHonorPointsChecked, "Yes", "No"), String)
            sw.WriteLine("PrintHPpoints = " & sMem)
            sMem = CType(IIf(bMakeableChecked, "Yes", "No"), String)
            sw.WriteLine("PrintMakeable = " & sMem)
            sMem = CType(IIf(bStatisiticsChecked, "Yes", "No"), String)
            sw.WriteLine("PrintStatistics = " & sMem)
            sMem = CType(IIf(bPrintLogo, "Yes", "No"), String)
            sw.WriteLine("PrintLogo = " & sMem)
            sw.WriteLine("SuitSymbol = " & "optColor" & iSuitSymbol.ToString)
            sw.WriteLine("CurtainDoubleSided = No")
            sw.WriteLine("MaxPerPage = " & iMaxPerPage.ToString)
            iLoc = CInt(IIf(bBoldHeader, 1, 0))
            iLoc += IIf(bBoldCards, 2, 0)
            sw.WriteLine("BoldCardHead = " + iLoc.ToString)
            sw.WriteLine("FolderToDesktop = No")
            sw.Flush()

            sw.Close()
            sw.Dispose()
        End Using

        If bMustwriteIniToProgramFolder Then
            MsgBox("copy code here", vbOKOnly, "remember")
            Dim sInifileName3 As String = My.Application.Info.DirectoryPath & "\" & sPrintIniName
            If File.Exists(sInifileName3) Then File.Delete(sInifileName3)
            Dim fs3 As New FileStream(sInifileName3, FileMode.CreateNew, FileAccess.Write)

            Using sw As New StreamWriter(fs3) With {.NewLine = vbNewLine}
                Debug.WriteLineIf(bDebugWKI, "write second file " + sInifileName3)
                sw.WriteLine(";")
                sw.WriteLine("[PrintHeaderTags]")
                sw.WriteLine("FirstRowLeft = " & sFirstRowLeft)
                sw.WriteLine("FirstRowRight = " & sFirstRowRight)
                sw.WriteLine("SecondRowLeft = " & sSecondRowLeft)
                sw.WriteLine("SecondRowRight = " & sSecondRowRight)
                sw.WriteLine("FilePath = " & sDataFolder)
                sw.WriteLine("FileNameBody = " & sEventName & sSession)
                sw.WriteLine("JPGfile = " & sJPGdriveFolderFileInEvent)
                If bPrintLogo Then
                    sw.WriteLine("JPGfile = " & sJPGdriveFolderFileInEvent)
                Else
                    sw.WriteLine("JPGfile = " + """""")
                End If
                sw.WriteLine("MakeableFile = " & sKBLdriveFolderFileInEvent)
                sw.WriteLine("GSdllAddress")
                sw.WriteLine("AddToHeader = 0")
                sw.WriteLine("")
                sw.WriteLine("[DealNumberTags]")
                sw.WriteLine("DealsGenerated = " & (CType(iLastDealToPrint, Double) - CType(iFirstDealToPrint, Double) + 1).ToString)
                sw.WriteLine("FirstDealGenerated = " & iFirstDealToPrint.ToString)
                sw.WriteLine("LastDealGenerated = " & iLastDealToPrint.ToString)
                sw.WriteLine("FirstDealToPrint = " & iFirstDealToPrint.ToString)
                sw.WriteLine("LastDealToPrint = " & iLastDealToPrint.ToString)
                sw.WriteLine("PrintAmount = " & (CType(iLastDealToPrint, Double) - CType(iFirstDealToPrint, Double) + 1).ToString)
                sw.WriteLine("CopyToDesktop = No")
                sw.WriteLine("UseInternetForHelp = No")
                sw.WriteLine("")
                sw.WriteLine("[LayoutTags]")
                sw.WriteLine("LandscapeMode = " & sLandscape)
                sw.WriteLine("UserSettings = " & sDealsPerPageInfoToHandPrint)
                sMem = CType(IIf(bHonorPointsChecked, "Yes", "No"), String)
                sw.WriteLine("PrintHPpoints = " & sMem)
                sMem = CType(IIf(bMakeableChecked, "Yes", "No"), String)
                sw.WriteLine("PrintMakeable = " & sMem)
                sMem = CType(IIf(bStatisiticsChecked, "Yes", "No"), String)
                sw.WriteLine("PrintStatistics = " & sMem)
                sMem = CType(IIf(bPrintLogo, "Yes", "No"), String)
                sw.WriteLine("PrintLogo = " & sMem)
                sw.WriteLine("SuitSymbol = " & "optColor" & iSuitSymbol.ToString)
                sw.WriteLine("CurtainDoubleSided = No")
                sw.WriteLine("MaxPerPage = " & iMaxPerPage.ToString)
                iLoc = CInt(IIf(bBoldHeader, 1, 0))
                iLoc += IIf(bBoldCards, 2, 0)
                sw.WriteLine("BoldCardHead = " + iLoc.ToString)
                sw.WriteLine("FolderToDesktop = No")
                sw.Flush()

                sw.Close()
                sw.Dispose()
            End Using

        End If
        Return True
L0:
        Return False
    End Function
    ''' <summary>
    ''' Restores settings from the first ini found, checking the DATA folder, then aux_files, then
    ''' the program folder. A find in the program folder also sets bMustwriteIniToProgramFolder. The
    ''' values are parsed into shared fields and then pushed into the header boxes, the check boxes
    ''' and the suit radio.
    ''' </summary>
    Private Function fReadKludgeINI(bdbg As Boolean) As Boolean
        Dim iLoc1 As Integer, iLoc2 As Integer, iLoc3 As Integer
        Dim sSearch As String, sMem As String = ""
        Dim sValue As String, iBoldCardHead As Integer, bLDbg As Boolean = bdbg
        Dim bFileExistsInDataDirectory As Boolean = False, bFileExistsInAuxfileDirectory As Boolean = False
        bMustwriteIniToProgramFolder = False
        fReadKludgeINI = False
        On Error GoTo L0

        Debug.WriteLineIf(bdbg, "in beginning of freadkludgeini")

        If File.Exists(sDataFolder & sPrintIniName) And Directory.Exists(sDataFolder) Then
            bFileExistsInDataDirectory = True
            sMem = sDataFolder & sPrintIniName
            Debug.WriteLineIf(bLDbg, "will be reading from sdatafolder:´" & sDataFolder & "<--")
        ElseIf File.Exists(sAuxFilesFolder & sPrintIniName) And Directory.Exists(sAuxFilesFolder) Then
            bFileExistsInAuxfileDirectory = True
            sMem = sAuxFilesFolder & sPrintIniName
            Debug.WriteLineIf(bLDbg, "will be reading from sauxfilesfolder: " & sAuxFilesFolder & "<--")
        ElseIf File.Exists(My.Application.Info.DirectoryPath & "\" & sPrintIniName) Then
            MsgBox("Reading PrintPBNdata.ini from program folder" & vbNewLine & My.Application.Info.DirectoryPath & vbNewLine & "this happens if you do not start program from BOS",
                   vbInformation, "Perhaps error")
            Debug.WriteLineIf(bLDbg, "will be reading from application folder: " & My.Application.Info.DirectoryPath & "<--")
            sMem = My.Application.Info.DirectoryPath & "\" & sPrintIniName
            bMustwriteIniToProgramFolder = True
        Else
            MsgBox("No old inifolder was found", vbExclamation, "write once first")
        End If
        If bFileExistsInDataDirectory Or bFileExistsInAuxfileDirectory Or bMustwriteIniToProgramFolder Then
            Debug.WriteLineIf(bLDbg, "Now reading from ini from: " & sMem)
            Dim fl As New FileStream(sMem, FileMode.Open, FileAccess.Read)
            iLoc1 = CType(fl.Length, Integer)
            Debug.WriteLineIf(bdbg, "will be reading file: " & fl.ToString)

            Dim br As New BinaryReader(fl)
            ' Reads the whole file as one string for the substring searches below.
            sMem = New String(br.ReadChars(iLoc1))
            fl.Close()
            ' Keys are found by plain substring search, and the first hit anywhere in the file
            ' wins. A missing key leaves the current value untouched. Only the header texts, deal
            ' range, JPGfile, MakeableFile (from the DATA folder's ini only, as another folder's
            ' ini names another event's file), PrintHPpoints, PrintStatistics, SuitSymbol and
            ' BoldCardHead are read back. The layout keys, PrintMakeable and PrintLogo keep their
            ' current values.
            sSearch = "FirstRowLeft"
            ' The value is the text between "= " and the line break. iLoc2 is the 1-based position
            ' of =, so the 0-based start iLoc2 + 1 skips the = and one space, and the length stops
            ' before the CR. For "FirstRowLeft = Club" at the start of the file, = is at 14 and CR
            ' at 20, so Substring(15, 4) gives Club.
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                sFirstRowLeft = sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim
            End If
            sSearch = "FirstRowRight"
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                sFirstRowRight = sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim
            End If
            sSearch = "SecondRowLeft"
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                sSecondRowLeft = sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim
            End If
            sSearch = "SecondRowRight"
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                sSecondRowRight = sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim
            End If

            sSearch = "FirstDealToPrint"
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                ' The deal numbers must be digits. Other text raises an error, and the read ends
                ' with False.
                iFirstDealToPrint = CType(sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim, Integer)
            End If
            sSearch = "LastDealToPrint"
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                iLastDealToPrint = CType(sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim, Integer)
            End If
            Debug.WriteLineIf(bdbg, "before: JPGfile")
            sSearch = "JPGfile"
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                ' JPGfile replaces the event JPG path, including the two-quote value written when
                ' the logo was off.
                sJPGdriveFolderFileInEvent = sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim
            End If
            sSearch = "MakeableFile"
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 And bFileExistsInDataDirectory Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                sKBLdriveFolderFileInEvent = sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim
            End If
            Debug.WriteLineIf(bdbg, "before: PrintHPpoints")
            sSearch = "PrintHPpoints"
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                sValue = sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim
                Debug.WriteLineIf(bLDbg, "PrintHPpoints: " & sValue)
                ' Any value other than exactly Yes reads as False.
                bHonorPointsChecked = (sValue = "Yes")
            End If
            sSearch = "PrintStatistics"
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                sValue = sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim
                Debug.WriteLineIf(bLDbg, "PrintStatistics: " & sValue)
                bStatisiticsChecked = (sValue = "Yes")
            End If

            Debug.WriteLineIf(bdbg, "before: SuitSymbol")
            sSearch = "SuitSymbol"
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                sValue = sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim
                Debug.WriteLineIf(bLDbg, "suitsymbolsascii: " & sValue)
                Debug.WriteLineIf(bLDbg, "optcolor: " + "optColor")
                Debug.WriteLineIf(bLDbg, "optcolor: " & "optColor".Length.ToString)
                ' The single character after optColor becomes the number, so optColor3 gives 3.
                iSuitSymbol = CType(sValue.Substring("optColor".Length, 1), Integer)
                Debug.WriteLineIf(bLDbg, "suitsymbolsnum: " & iSuitSymbol.ToString)
            End If
            sSearch = "BoldCardHead"
            iLoc1 = InStr(sMem, sSearch)
            If iLoc1 > 0 Then
                iLoc2 = InStr(iLoc1, sMem, "=")
                iLoc3 = InStr(iLoc2, sMem, vbNewLine)
                iBoldCardHead = CType(sMem.Substring(iLoc2 + 1, iLoc3 - 2 - iLoc2).Trim, Integer)
                Debug.WriteLineIf(bLDbg, "bolding: " & iBoldCardHead.ToString)
                ' A value outside 0 to 3 leaves both bold flags unchanged.
                Select Case iBoldCardHead
                    Case 0
                        bBoldHeader = False
                        bBoldCards = False
                    Case 1
                        bBoldHeader = True
                        bBoldCards = False
                    Case 2
                        bBoldHeader = False
                        bBoldCards = True
                    Case 3
                        bBoldHeader = True
                        bBoldCards = True
                    Case Else
                        Debug.WriteLineIf(bLDbg, "bolding should not be here: ")

                End Select
                Debug.WriteLineIf(bLDbg, "boldingboolean: " & bBoldHeader.ToString & " " & bBoldCards.ToString)
            End If
            Debug.WriteLineIf(bdbg, "before text objects ")
            ' The restored values go to controls in groups 5, 7 and 8 by child index, so those
            ' groups must already be built.
            CType(Me.Controls(5).Controls(2), TextBox).text = sFirstRowLeft
            CType(Me.Controls(5).Controls(3), TextBox).text = sSecondRowLeft
            CType(Me.Controls(5).Controls(4), TextBox).text = sFirstRowRight
            CType(Me.Controls(5).Controls(5), TextBox).text = sSecondRowRight
            Debug.WriteLineIf(bdbg, "before check objects ")
            CType(Me.Controls(7).Controls(10), CheckBox).Checked = bBoldHeader
            Debug.WriteLineIf(bLDbg, "boldheader: " & bBoldHeader.ToString)
            CType(Me.Controls(7).Controls(11), CheckBox).Checked = bBoldCards
            Debug.WriteLineIf(bLDbg, "boldcards: " & bBoldCards.ToString)
            ' The honor points, statistics and logo boxes are set here too, and the first
            ' activation later resets them.
            CType(Me.Controls(8).Controls(4), CheckBox).Checked = bHonorPointsChecked
            Debug.WriteLineIf(bLDbg, "honorPoints: " & bHonorPointsChecked.ToString)
            CType(Me.Controls(8).Controls(5), CheckBox).Checked = bStatisiticsChecked
            Debug.WriteLineIf(bLDbg, "statistics: " & bStatisiticsChecked.ToString)
            CType(Me.Controls(8).Controls(6), CheckBox).Checked = bPrintLogo
            Debug.WriteLineIf(bLDbg, "logo: " & bPrintLogo.ToString)
            Debug.WriteLineIf(bdbg, "before button objects ")
            ' Radio children 7 to 9 hold suit symbols 1 to 3, hence the + 6, so iSuitSymbol must
            ' be 1 to 3 here.
            CType(Me.Controls(7).Controls(iSuitSymbol + 6), RadioButton).checked = True
            Debug.WriteLineIf(bLDbg, "suitsymbol: " & iSuitSymbol.ToString)
        Else
            MsgBox("No previous ini-file found with name " & vbNewLine & sDataFolder & "PrintPBNdata.ini" & vbNewLine & "or" & vbNewLine & sAuxFilesFolder & sPrintIniName, vbInformation, "INFO")
        End If

        Return True
' A runtime error lands here and returns False.
L0:
    End Function
    Private Function fShowControls(bdbg As Boolean) As Boolean
        Debug.WriteLineIf(bdbg, "fShowControls")
        Dim oCntrol As Control, iLenA As Integer, iLenB As Integer, iAlfa As Integer
        If 0 <> 0 Then
            iLenA = Me.Controls.Count - 1
            For iAlfa = 0 To iLenA
                Debug.Print("  ")
                Debug.Print(iAlfa & " " & Me.Controls(iAlfa).Name)
                Debug.Print("-------------------------------")
                iLenB = 0
                For Each oCntrol In Me.Controls(iAlfa).Controls
                    Debug.Print("   " & iLenB & " " & oCntrol.Name)
                    iLenB += 1
                Next
            Next
            Debug.Print(Me.Controls(8).Controls(4).Tag)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds the KBL line templates. Even pieces 0 to 60 hold "?" and odd pieces a tab, which
    ''' gives 31 tab-separated cells. Pieces 4 to 10 head the columns N, S, E and W. Pieces 12, 22,
    ''' 32, 42 and 52 head the five groups N, S, H, D and C, each followed by its four value cells.
    ''' Piece 0 takes the deal number later.
    ''' </summary>
    Private Function fInitializeForMakeable(bdbg As Boolean) As Boolean
        Debug.WriteLineIf(bdbg, "fInitializeForMakeable")
        Dim i As Integer
        For i = 1 To iMKBL Step 2
            sMakeableOne(i) = vbTab
            sMakeableOne(i - 1) = "?"
            sMakeableOneNoData(i) = vbTab
            sMakeableOneNoData(i - 1) = "?"
        Next
        sMakeableOne(2) = " "
        sMakeableOne(4) = "N"
        sMakeableOne(6) = "S"
        sMakeableOne(8) = "E"
        sMakeableOne(10) = "W"
        sMakeableOne(12) = "N"
        sMakeableOne(22) = "S"
        sMakeableOne(32) = "H"
        sMakeableOne(42) = "D"
        sMakeableOne(52) = "C"
        sMakeableOneNoData(2) = " "
        sMakeableOneNoData(4) = "N"
        sMakeableOneNoData(6) = "S"
        sMakeableOneNoData(8) = "E"
        sMakeableOneNoData(10) = "W"
        sMakeableOneNoData(12) = "N"
        sMakeableOneNoData(22) = "S"
        sMakeableOneNoData(32) = "H"
        sMakeableOneNoData(42) = "D"
        sMakeableOneNoData(52) = "C"
        Return True

    End Function
    ''' <summary>
    ''' Writes the KBL file: one line per loaded deal from sMakeableAll, then "?" lines numbered up
    ''' to iMaxdeals, so a file of up to 160 deals always gets 160 lines. It needs sMakeableAll
    ''' filled by fGenerateMakeable and a path that does not exist yet.
    ''' </summary>
    Private Function fWriteKBL() As Boolean
        Dim ii As Integer, j As Integer, sMem As String
        ' CreateNew fails on an existing file, which is why subMakePdf deletes it first.
        Dim fs2 As New FileStream(sKBLdriveFolderFileInEvent, FileMode.CreateNew, FileAccess.Write)
        Dim sw As New StreamWriter(fs2)
        For ii = 1 To iPBNdealsInFile
            sMem = ""
            For j = 0 To iMKBL
                sMem += sMakeableAll(j, ii)
            Next
            sw.WriteLine(sMem)
        Next

        For ii = 1 + iPBNdealsInFile To iMaxdeals
            sMem = ""
            ' Only the number cell changes; the other cells keep their "?" template values.
            sMakeableOneNoData(0) = ii.ToString
            For j = 0 To iMKBL
                sMem += sMakeableOneNoData(j)
            Next
            sw.WriteLine(sMem)
        Next
        ' The writer is flushed before the stream closes, so its buffered text reaches the file.
        sw.Flush()
        fs2.Flush()
        fs2.Close()
        Return True
    End Function

    ''' <summary>
    ''' Maps an index to a deals-per-page code in the UserSettings form, with L for landscape: 14
    ''' gives 24L and 15 gives 24. An index with no case, such as 9, gives an empty string.
    ''' </summary>
    Public Function fDealsPerPage(iIndex As Integer) As String
        Dim s As String
        Select Case iIndex
            Case 0 : s = "1"
            Case 1 : s = "2"
            Case 2 : s = "4L"
            Case 3 : s = "6L"
            Case 4 : s = "6"
            Case 5 : s = "8"
            Case 6 : s = "9L"
            Case 7 : s = "12L"
            Case 8 : s = "15L"
            Case 10 : s = "15"
            Case 11 : s = "16L"
            Case 12 : s = "18"
            Case 13 : s = "20L"
            Case 14 : s = "24L"
            Case 15 : s = "24"
            Case 16 : s = "28"
            Case 17 : s = "32"
            Case 18 : s = "35"
            Case Else : s = ""
        End Select
        fDealsPerPage = s
    End Function
    ''' <summary>
    ''' Splits the command text into params and the shared event fields. Each value runs from the
    ''' end of its key to the start of the next key, so the keys must come in the order Event=,
    ''' Session=, BOS=. In another order Mid gets a negative length and throws. For "Event=Club
    ''' Session=1 BOS=D:\BOS\Events" it gives event Club, session #1, data folder
    ''' D:\BOS\Events\Club\data\ and params(7) D:\BOS.
    ''' </summary>
    Public Function splitBOScommandParameters(ByRef sCmd As String) As Boolean
        On Error GoTo 0
        Dim iLoc As Integer, sMessage As String
        Dim bEvent As Boolean = False
        Dim iOptLen As Integer = Len(sOPT), iEveLen As Integer = Len(sEVE), iSesLen As Integer = Len(sSES), iBOSLen As Integer = Len(sBOS)
        Dim iOpt As Integer, iEve As Integer, iSes As Integer, iBos As Integer
        splitBOScommandParameters = False

        ' A text over 249 characters only gets a warning.
        If Len(sCmd) > 249 Then MsgBox("Probably too long command string" & vbNewLine & vbNewLine &
                                       "Command string = " & vbNewLine & sCmd, vbExclamation, "Warning, please check outcome")
        Dim sCmdTemp As String = sCmd.Trim

        ReDim params(7)
        iOpt = InStr(LCase(sCmdTemp), LCase(sOPT))
        iEve = InStr(LCase(sCmdTemp), LCase(sEVE))
        iSes = InStr(LCase(sCmdTemp), LCase(sSES))
        iBos = InStr(LCase(sCmdTemp), LCase(sBOS))
        If iBos = 0 Or iEve = 0 Or iSes = 0 Then
            MsgBox("All needed parameter start points are not found." & vbNewLine & vbNewLine &
                   "Please check for correct FrontHandPrint program." & vbNewLine & "Command string = " & vbNewLine & sCmd & vbNewLine & "Routine= splitBoscommandParameters",
                   vbCritical, "Error exiting")
            Exit Function
        End If
        ' Past the check above, all three keys are present, so params(0) takes sFRT.
        If iBos <> 0 And iEve <> 0 And iSes <> 0 Then bEvent = True
        If bEvent Then
            params(0) = sFRT
        Else
            params(0) = Mid(sCmdTemp, iOpt + iOptLen, iEve - iOpt - iOptLen).Trim
        End If
        params(1) = Mid(sCmdTemp, iEve + iEveLen, iSes - iEve - iEveLen).Trim
        params(2) = Mid(sCmdTemp, iSes + iSesLen, iBos - iSes - iSesLen).Trim
        params(3) = Mid(sCmdTemp, iBos + iBOSLen).Trim
        ' The first three characters, for example D:\.
        sBOSdrive = params(3).Substring(0, 3)
        sEventName = params(1)
        ' Session 1 becomes #1, matching file names such as Club#1.pbn.
        sSession = "#" + params(2)
        sDriveBosDir = params(3)
        sDriveBosDirEventData = params(3) & "\" & params(1) & "\data\"
        ' The join doubles a backslash when BOS= ends with one; Replace folds it.
        sDriveBosDirEventData = sDriveBosDirEventData.Replace("\\", "\")
        params(4) = sDriveBosDirEventData
        params(5) = params(1) & "#" + params(2)
        sBosFileNameBody = params(5)
        sDriveBosDirEventDump = params(3) & "\" & params(1) & "\dump\"
        sDriveBosDirEventDump = sDriveBosDirEventDump.Replace("\\", "\")
        params(6) = sDriveBosDirEventDump
        params(7) = params(3)
        ' params(7) drops the last folder, so D:\BOS\Events becomes D:\BOS.
        iLoc = InStrRev(params(7), "\")
        If iLoc > 0 Then params(7) = params(7).Substring(0, iLoc - 1)

        ' An empty part stops the loop with a message naming it, and the function returns False.
        For iLoc = LBound(params) To UBound(params)
            If Len(params(iLoc)) = 0 Then
                If iLoc = 0 Then
                    sMessage = "No option value"
                ElseIf iLoc = 1 Then
                    sMessage = "No event name"
                ElseIf iLoc = 2 Then
                    sMessage = "No session info"
                ElseIf iLoc = 3 Then
                    sMessage = "No BOS folder name"
                ElseIf iLoc = 4 Then
                    sMessage = "Folder name"
                ElseIf iLoc = 5 Then
                    sMessage = "File body"
                ElseIf iLoc = 6 Then
                    sMessage = "dump directrory for selected event"
                ElseIf iLoc = 7 Then
                    sMessage = "Just bos and nothing more"
                Else
                    sMessage = "Perhaps a new parameter"
                End If
                MsgBox(sMessage & vbNewLine & " in command string " & vbNewLine & vbNewLine & "Command string = " & vbNewLine & sCmd & vbNewLine & "Routine= splitBoscommandParameters",
                       vbCritical, "Error exiting")
                Exit Function
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Makes sure the event has a logo when one is to be printed, preferring the aux standard logo.
    ''' With the logo off it returns False and changes nothing. With an aux logo it copies that file
    ''' over the event JPG, replacing any older one. Without an aux logo it returns True only if the
    ''' event JPG already exists. The JPG button text reports which case happened.
    ''' </summary>
    Public Function fChangeAndCopyJPG(bdbg As Boolean) As Boolean

        Dim bLDbg As Boolean = bdbg
        fChangeAndCopyJPG = False
        If bPrintLogo Then
            Dim oButton As Button
            On Error GoTo L0
            oButton = Me.Controls(5).Controls(8)
            oButton.Width = 490
            ' The first branch handles a missing aux logo, the second an aux logo that exists.
            If Not File.Exists(sJPGdriveFolderFileAux) Then
                Debug.WriteLineIf(bLDbg, "fChangeAndCopyJPG  no file exists")
                If Not File.Exists(sJPGdriveFolderFileInEvent) Then
                    oButton.Text = "Must find JPG, click here to select"
                Else
                    oButton.Text = "Event JPG already exists, no need to copy"
                    fChangeAndCopyJPG = True
                End If
            Else
                Debug.WriteLineIf(bLDbg, "fChangeAndCopyJPG  no file exists ELSE")

                If Not File.Exists(sJPGdriveFolderFileInEvent) Then
                    FileCopy(sJPGdriveFolderFileAux, sJPGdriveFolderFileInEvent)
                    oButton.Text = "Standard JPG copied to this event"

                    fChangeAndCopyJPG = True
                Else
                    If File.Exists(sJPGdriveFolderFileInEvent) Then
                        File.Delete(sJPGdriveFolderFileInEvent)
                    End If

                    FileCopy(sJPGdriveFolderFileAux, sJPGdriveFolderFileInEvent)
                    Debug.WriteLineIf(bLDbg, "Old JPG in event was overwritten")
                    oButton.Text = "Old JPG in event was overwritten"

                    fChangeAndCopyJPG = True
                End If
            End If
            oButton.Enabled = True
            Exit Function
L0:
            ' An error returns False.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Gives the event's PBN and HTM files the expected names. It looks in the DATA folder and then
    ''' in the event folder. In each folder, a single .pbn or .htm with another name is copied to
    ''' sSelectedPBNfile or sSelectedHTMfile, and the original is deleted. Two or more files of one
    ''' kind stop the search with a message. It returns True only if a PBN and an HTM were found,
    ''' and then refreshes the event logo.
    ''' </summary>
    Public Function fRenamePBNHTML(bdbg As Boolean) As Boolean
        Dim fRename As String, sErrorMessage As String = "", iPBN As Integer = 0, iHTM As Integer = 0,
            bLDbg As Boolean = bdbg
        On Error GoTo L0
        Debug.WriteLineIf(bLDbg, "sDriveBosDirEventData : >" + sDriveBosDirEventData + "<")
        ' GetFiles throws when this folder is missing, and the handler then returns False.
        Dim di As New DirectoryInfo(sDriveBosDirEventData)
        fRename = sSelectedPBNfile
        Dim aryFi As FileInfo() = di.GetFiles("*.pbn")
        Debug.WriteLineIf(bLDbg, "starting 01")
        ' GetUpperBound gives -1 for no files, 0 for one, and more for several.
        If aryFi.GetUpperBound(0) > 0 Then
            MsgBox("there are several PBNfiles" + vbNewLine + "cannot select which one to use", vbInformation, "exiting")
        Else
            If aryFi.GetUpperBound(0) = 0 Then iPBN += 1
            For Each fi As FileInfo In aryFi
                ' The names are compared exactly, case included, after backslashes are turned into
                ' slashes.
                If fi.FullName.Replace("\", "/") <> fRename.Replace("\", "/") Then
                    FileCopy(fi.FullName, fRename)
                    File.Delete(fi.FullName)
                End If
            Next
            Debug.WriteLineIf(bLDbg, "starting 02")

            fRename = sSelectedHTMfile
            aryFi = di.GetFiles("*.htm")
            If aryFi.GetUpperBound(0) > 0 Then
                MsgBox("There are several HTMfiles" + vbNewLine + "cannot select which one to use", vbInformation, "exiting")
            Else
                If aryFi.GetUpperBound(0) = 0 Then iHTM += 1
                For Each fi As FileInfo In aryFi
                    If fi.FullName.Replace("\", "/") <> fRename.Replace("\", "/") Then
                        FileCopy(fi.FullName, fRename)
                        File.Delete(fi.FullName)
                    End If
                Next

                Debug.WriteLineIf(bLDbg, "starting 03")
                ' Second pass over the event folder directly under the BOS= folder, with the same
                ' rules.
                Dim diBos As DirectoryInfo = New DirectoryInfo(sDriveBosDir & "\" & sEventName)
                fRename = sSelectedPBNfile
                aryFi = diBos.GetFiles("*.pbn")
                If aryFi.GetUpperBound(0) > 0 Then
                    MsgBox("there are several PBNfiles" + vbNewLine + "cannot select which one to use", vbInformation, "exiting")
                Else
                    If aryFi.GetUpperBound(0) = 0 Then iPBN += 1
                    For Each fi As FileInfo In aryFi
                        If fi.FullName.Replace("\", "/") <> fRename.Replace("\", "/") Then
                            FileCopy(fi.FullName, fRename)
                            File.Delete(fi.FullName)
                        End If
                    Next
                    Debug.WriteLineIf(bLDbg, "starting 04")

                    fRename = sSelectedHTMfile
                    aryFi = diBos.GetFiles("*.htm")
                    If aryFi.GetUpperBound(0) > 0 Then
                        MsgBox("There are several HTMfiles" + vbNewLine + "cannot select which one to use", vbInformation, "exiting")
                    Else
                        If aryFi.GetUpperBound(0) = 0 Then iHTM += 1
                        For Each fi As FileInfo In aryFi
                            If fi.FullName.Replace("\", "/") <> fRename.Replace("\", "/") Then
                                FileCopy(fi.FullName, fRename)
                                File.Delete(fi.FullName)
                            End If
                        Next

                        Debug.WriteLineIf(bLDbg, "starting 05 iP : " + iPBN.ToString)
                        Debug.WriteLineIf(bLDbg, "starting 06 iH : " + iHTM.ToString)
                        ' Each count is the number of the two folders that held exactly one file
                        ' of that kind.
                        If iPBN = 0 Then sErrorMessage = "No PBNfile to convert was found" + vbNewLine

                        If iHTM = 0 Then sErrorMessage = "No HTMfile to convert was found"
                        If Len(sErrorMessage) > 0 Then
                            MsgBox(sErrorMessage, vbCritical, "Error")
                        Else
                            bOK = fChangeAndCopyJPG(0 = 1)
                            Return True
                        End If
                    End If
                End If

            End If
        End If
' Every path other than full success ends here with False.
L0:
        Return False
    End Function

    ''' <summary>
    ''' Creates the event DATA folder named on the command line if it is missing.
    ''' </summary>
    Public Function fMakeDataFolders(bdbg As Boolean) As Boolean
        Debug.WriteLineIf(bdbg, "fMakeDataFolders")
        On Error GoTo L0
        Dim bOK As Boolean = False, sEventDumpLogDir As String = sDriveBosDirEventData
        If Not Directory.Exists(sEventDumpLogDir) Then Directory.CreateDirectory(sEventDumpLogDir)
        sEventDumpLogDir = sDriveBosDirEventData
        If Not Directory.Exists(sEventDumpLogDir) Then Directory.CreateDirectory(sEventDumpLogDir)
        Return True
L0:
        Return False
    End Function
    ''' <summary>
    ''' Stores the form's top and left in iMainTop and iMainLeft. With the logo off it then returns
    ''' True at once. Otherwise it shows frmShowJPG, waits in a DoEvents loop until bFrmJPGisOpen is
    ''' cleared, and puts the selected JPG name on the JPG button when the button text differs.
    ''' </summary>
    Public Function fShowDefaultJPG(bLocalDbg As Boolean) As Boolean
        Dim oJpgButtonControl As Button
        Dim bLDbg As Boolean = bLocalDbg
        On Error GoTo L0
        iMainTop = Me.Top
        iMainLeft = Me.Left
        Debug.WriteLineIf(bLDbg, "iMainTop " + iMainTop.ToString)
        Debug.WriteLineIf(bLDbg, "iMainleft " + iMainLeft.ToString)

        fShowDefaultJPG = False

        If Not bPrintLogo Then Return True

        Debug.WriteLineIf(bLDbg, "before show in fShowDefaultJPG")
        ' The flag is set before Show, so the wait below does not end at once.
        bFrmJPGisOpen = True
        frmShowJPG.Show()
        Debug.WriteLineIf(bLDbg, "after show in fShowDefaultJPG")

        Do
            My.Application.DoEvents()
        Loop Until Not bFrmJPGisOpen
        Debug.WriteLineIf(bLDbg, "after doevents in fShowDefaultJPG")

        oJpgButtonControl = Me.Controls(5).Controls(8)

        Debug.WriteLineIf(bLDbg, "oButtonJPG.Text " & oJpgButtonControl.Text & vbNewLine &
                          "sSelectedJPGfile " & sSelectedJPGfile & "   In fShowDefaultJPG of FrontHandPrint")
        If oJpgButtonControl.Text.Trim.ToUpper <> sSelectedJPGfile.Trim.ToUpper Then
            oJpgButtonControl.Text = "Now the JPG file is: " + sSelectedJPGfile
            oJpgButtonControl.BackColor = Color.Transparent
            oJpgButtonControl.ForeColor = Color.Black
            Me.Refresh()
        End If
        fShowDefaultJPG = True
        Debug.WriteLineIf(bLDbg, "successfully out of fShowDefaultJPG ")

        Exit Function
L0:
        Debug.WriteLineIf(bLDbg, "error in fShowDefaultJPG ")

    End Function

    ''' <summary>
    ''' Fills the texts that fGenerateMakeable prints for solver return codes, indexed by the code
    ''' with its sign reversed.
    ''' </summary>
    Public Function fSetDDSerrorCodes() As Boolean
        On Error GoTo L0
        sDDSError(0) = "No fault"
        sDDSError(1) = "Unknown fault"
        sDDSError(2) = "No of cards = 0"
        sDDSError(3) = "target > Number of tricks left"
        sDDSError(4) = "Duplicated cards"
        sDDSError(5) = "target < -1"
        sDDSError(7) = "target >13"
        sDDSError(8) = "solutions < 1"
        sDDSError(9) = "solutions > 3"
        sDDSError(10) = "No of cards > 52"
        sDDSError(11) = "Not used error code"
        sDDSError(12) = "Suit or rank value out of range for deal.currentTrickSuit or deal.currentTrickRank."
        sDDSError(13) = "Card already played in the current trick is also defined as a remaining card to play."
        sDDSError(14) = "Wrong number of remaining cards for a hand."
        sDDSError(15) = "threadIndex < 0 or >=noOfThreads, noOfThreads is the configured maximum number of threads."
        Return True
L0:
        Return False
    End Function
End Class
