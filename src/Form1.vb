' Windows form that reads binary cycle logs made of tagged HEADER, STDLIN and SIGNED records and
' shows them in a ListView, either as one file's records or as one summary row per log in a chosen
' folder. carica_dati fills the shared lists HL, SL and SIGND from a single file, and
' Carica_headers fills BrowsingHL, SL and LOG_Summary from every log in a folder. InitList,
' BuildList and PrintList_BrowseFolder then draw the list from whatever those lists hold.
' elaboraDati walks SL once and picks rows per cycle phase, writing them as HTML lines in strHtml
' and as cells of the iTextSharp table TabellaPdf; the report menu and MakePDF save that output.
' The UI language is an index kept in a small binary file beside the program, and LanguageLoad
' sets every label from it and refreshes the view. Because these methods share form-level state,
' the load step must run before the list, report or PDF step that reads it.
Imports System.IO
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Public Class Form1

    ''' <summary>
    ''' Caption for every message box the form raises, kept apart from the window title that
    ''' Form1_Load sets.
    ''' </summary>
    Private titolo_applicazione As String = "LOG VIEWER"
    ''' <summary>
    ''' Name of the settings file in the program folder; its first byte is the language index, read
    ''' in Form1_Load and rewritten in cmbLingua_SelectionChangeCommitted.
    ''' </summary>
    Const CONFIG_NAME As String = "config.dat"

    ''' <summary>
    ''' Index 0 selects the English branch of LanguageLoad. It is written as an Integer, so a new
    ''' config file holds four bytes with the index in the first one.
    ''' </summary>
    Const DEFAULT_LANGUAGE = 0
    ''' <summary>
    ''' Source of phase names, alarm texts and cycle names for the list, the HTML report and the PDF
    ''' table alike.
    ''' </summary>
    Dim myFaseCiclo As New FaseCiclo
    '-------------------------------------------
    '        Risorse del programma
    Public strNomefile As String = ""
    Public strNomeFW As String = ""
    Public strFWRelease As String = ""
    Public strTotCicli As String = ""
    Public strTipoCiclo As String = ""
    Public strEsitoCiclo As String = ""
    Public strSeriale As String = ""
    Public strData As String = ""
    Public strOra As String = ""
    Public strAllarme As String = ""
    Public strFaseCiclo As String = ""
    Public strTimeleft As String = ""
    Public strVrete As String = ""
    Public strFilename As String = ""
    Public strMessage As String = " "
    ''' <summary>
    ''' Folder of the current log or of the browsed folder, with no trailing separator;
    ''' ListView1_Click joins file names to it with "\" and MakePDF puts its Report folder under it.
    ''' </summary>
    Public strPath As String = ""
    ''' <summary>
    ''' Entity forms of three headings, set only by the French branch of LanguageLoad and read only
    ''' by elaboraDati when that language is selected.
    ''' </summary>
    Public strFWReleaseHtml As String = " "
    Public strSerialeHtml As String = " "
    Public strTotCicliHtml As String = " "

    Public strError As String = "Cannot open this file"
    Public strSign As String = ""
    Public strNotValidated As String = ""
    Public strSignErr As String = ""

    ''' <summary>
    ''' One entry per header accepted by Carica_headers, holding the file name and outcome text, in
    ''' the same order as BrowsingHL so index i describes the same file in both.
    ''' </summary>
    Dim LOG_Summary As New Log_List

    ''' <summary>
    ''' File name clicked in the folder view; elaboraDati falls back to it when strFilename is still
    ''' empty.
    ''' </summary>
    Dim strNomeFileSel As String = ""
    Dim strBtn As String = "Back"
    Dim strAttenzione As String = ""
    ''' <summary>
    ''' Eight columns, matching the eight cells creTabPdf adds per call. elaboraDati recreates it
    ''' after MakePDF or the report click sets it to Nothing.
    ''' </summary>
    Dim TabellaPdf As New PdfPTable(8)
    ''' <summary>
    ''' Heading lines for the PDF, two or three depending on the cycle type, filled by elaboraDati
    ''' and read by position in MakePDF.
    ''' </summary>
    Dim int_pdf As Phrase
    ''' <summary>
    ''' Used as an ordered list of HTML lines; each line is read back with ToString when the report
    ''' file is written.
    ''' </summary>
    Dim strHtml As Phrase
    ''' <summary>
    ''' Heading for the HTML and PDF reports, chosen in carica_dati from the first letter of the
    ''' first header's FW_SERIES.
    ''' </summary>
    Dim strCompany As String = ""

    ''' <summary>
    ''' Restores the saved language or, on first run, creates the config file with the default
    ''' index, and only then sets the labels.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim configBuf(20) As Byte

        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\" & CONFIG_NAME) Then
            'le impostazioni nel file esistono
            Dim fsconfigfilerd As New FileStream(My.Application.Info.DirectoryPath & "\" & CONFIG_NAME, FileMode.Open, FileAccess.Read)
            Dim binreadertool As New BinaryReader(fsconfigfilerd)

            ' Only byte 0 is used, so the file must hold at least one byte. An index of 3 stored
            ' as 03 00 00 00 reads back as configBuf(0) = 3.
            configBuf = binreadertool.ReadBytes(4)

            ' Setting SelectedIndex from code does not raise SelectionChangeCommitted, so loading
            ' the setting does not write the file again.
            cmbLingua.SelectedIndex = configBuf(0)

            binreadertool.Close()
            fsconfigfilerd.Close()

            ' LanguageLoad must follow the index change, because it reads cmbLingua.SelectedIndex
            ' to pick the texts.
            LanguageLoad()
        Else
            'creazione del file e scrittura delle impostazioni di default

            Dim fsconfigwt As New FileStream(My.Application.Info.DirectoryPath & "\" & CONFIG_NAME, FileMode.Create, FileAccess.Write)
            Dim binwritertool As New BinaryWriter(fsconfigwt)

            'la sintassi seguente scriverà in modo continuo sul file e poi incrementerà la posizione del cursore
            binwritertool.Write(DEFAULT_LANGUAGE)

            binwritertool.Close()
            fsconfigwt.Close()
            cmbLingua.SelectedIndex = DEFAULT_LANGUAGE
            LanguageLoad()
        End If


        Me.Text = "LogViewer - " & Me.ProductVersion
        ' The back button and cycle label only apply to a file opened from the folder view or from
        ' the Open menu, so both start hidden.
        Btn_Indietro.Visible = False
        lblCiclo.Visible = False

    End Sub
    ''' <summary>
    ''' Opens one log chosen by the user, shows its records and switches the menus to single-file
    ''' mode.
    ''' </summary>
    Private Sub OpenFile()

        Dim open As New System.Windows.Forms.OpenFileDialog

        open.Filter = "Log files (*.log)|*.log|All files (*.*)|*.*"

        If open.ShowDialog = Windows.Forms.DialogResult.OK Then

            ' Only the last three characters are compared, in three exact casings; a name ending
            ' in "lOg", or a file picked under All files with another extension, gets strError
            ' instead.
            If open.FileName.Substring(open.FileName.Length - 3, 3) = "log" Or open.FileName.Substring(open.FileName.Length - 3, 3) = "LOG" Or open.FileName.Substring(open.FileName.Length - 3, 3) = "Log" Then
                ' carica_dati must run before InitList and BuildList, which read HL and SL to draw
                ' the columns and rows.
                carica_dati(open.FileName)
                ' Removing from the last separator keeps only the folder: "C:\logs\cycle12.log"
                ' gives "C:\logs".
                strPath = open.FileName.Remove(open.FileName.LastIndexOfAny({"\"c, "/"c}))
                InitList()
                BuildList()

                MenuOpzioni.Visible = True
                menu_CreaPDF1.Visible = True
                menu_CreaPDF2.Visible = False
                MenuOpzioni_Modo_Utente.Visible = True
                ' Clearing drops the summary of any earlier folder scan, so MakePDF's early return
                ' then depends only on strPath being set.
                LOG_Summary.Clear()
                ' strFilename is the file that elaboraDati and MakePDF(False) treat as the current
                ' one.
                strFilename = open.FileName
                Btn_Indietro.Visible = False
            Else
                MsgBox(strError, MsgBoxStyle.Exclamation, titolo_applicazione)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Lets the user pick a folder and lists every log found at its top level.
    ''' </summary>
    Private Sub FolderSelect()

        Dim open As New System.Windows.Forms.FolderBrowserDialog

        If open.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' On cancel nothing is rescanned and the list keeps its rows, but the menus below
            ' still switch to folder mode.
            Carica_headers(open.SelectedPath, True)
            strPath = open.SelectedPath
        End If

        lblCiclo.Visible = False
        MenuOpzioni.Visible = True
        ' In folder mode only the folder PDF entry is offered; the single-file report and PDF need
        ' the HL and SL of one file.
        menu_CreaPDF1.Visible = False
        MenuOpzioni_Modo_Utente.Visible = False
        menu_CreaPDF2.Visible = True

    End Sub
    ''' <summary>
    ''' Scans the top level of Path for logs, keeping each file's header and its last STDLIN record,
    ''' builds one summary entry per file and, with Print, redraws the folder list.
    ''' </summary>
    Sub Carica_headers(ByVal Path As String, ByVal Print As Boolean)

        Dim head As New HeaderData
        Dim st As New StdlinData
        Dim myBin(255) As Byte

        Dim file As String
        Dim stHEADER, stSTDLIN As String
        Dim fi As IEnumerator(Of String)
        Dim fs As FileStream
        Dim lettore As BinaryReader
        Dim myerror As Boolean
        Dim My_Element As New LOG_Element

        myerror = False

        ' Comparing a String with Nothing treats Nothing as empty, so both Nothing and "" skip the
        ' scan; Btn_Indietro_Click relies on this to redraw from the lists already held.
        If Path <> Nothing Then
            BrowsingHL.Clear()
            HL.Clear()
            SL.Clear()
            SIGND.Clear()
            LOG_Summary.Clear()
            Try
                ' Files matching either pattern are read one by one; an exception anywhere ends
                ' the scan, keeps the entries added so far and still lets the list be printed
                ' below.
                fi = My.Computer.FileSystem.GetFiles _
                                (Path, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, "*.LOG*", "*.log*").GetEnumerator

                While fi.MoveNext
                    file = fi.Current
                    fs = New FileStream(file, FileMode.Open, FileAccess.Read)
                    fs.Position = 0
                    lettore = New BinaryReader(fs)

                    ' legge "HEADER"
                    stHEADER = New String(lettore.ReadChars(6))
                    ' A file that does not start with HEADER is skipped and gets no summary entry.
                    If stHEADER = "HEADER" Then
                        ' legge i restanti 77 bytes dell'header
                        myBin = lettore.ReadBytes(HeaderData.TOTALBYTE)
                        ' A header rejected by BuildData adds nothing to BrowsingHL, SL or
                        ' LOG_Summary, so the three lists keep the same length.
                        If head.BuildData(myBin) < 0 Then
                            ' report error
                            myerror = True
                        Else
                            ' agginge l'header al vettore
                            BrowsingHL.Add(head)
                            'legge "STDLIN"
                            stSTDLIN = New String(lettore.ReadChars(6))
                            ' Each STDLIN record overwrites myBin, so when another tag or the end
                            ' of the file stops the loop, myBin holds the bytes of the last record
                            ' read.
                            While stSTDLIN = "STDLIN" 'Controllo che non trovi più stdlin per scartare il primo
                                myBin = lettore.ReadBytes(StdlinData.TOTALBYTE)
                                stSTDLIN = New String(lettore.ReadChars(6))

                            End While
                            ' The last record carries the cycle's final alarm, which becomes the
                            ' outcome shown for this file.
                            st.BuildData(myBin)
                            SL.Add(st)
                            ' A zero alarm is stored as -1 before GetAllarme turns it into the
                            ' outcome text, so the summary never passes 0 for it.
                            If SL.Items(SL.Count - 1).Allarme = 0 Then
                                SL.Items(SL.Count - 1).Allarme = -1
                            End If
                            My_Element.Outcome = myFaseCiclo.GetAllarme(SL.Items(SL.Count - 1).Allarme)
                            ' Strips the folder and one separator: with Path "C:\logs" (7
                            ' characters), "C:\logs\cycle12.log" loses 8 characters and leaves
                            ' "cycle12.log". Path must therefore have no trailing separator.
                            My_Element.LogName = file.Remove(0, Path.Length + 1)
                            LOG_Summary.Add(My_Element)
                        End If

                    End If
                    lettore.Close()
                    fs.Close()

                End While
            Catch ex As Exception
                ' generico
            End Try

        End If
        If Print Then
            PrintList_BrowseFolder()
        End If
    End Sub
    ''' <summary>
    ''' Draws the six-column folder view from BrowsingHL and LOG_Summary, which must hold the same
    ''' number of entries in the same order.
    ''' </summary>
    Sub PrintList_BrowseFolder()
        Dim i As Integer
        ListView1.Clear()
        ListView1.View = View.Details
        ListView1.Columns.Add("ID", 60, HorizontalAlignment.Left)
        ListView1.Columns.Add(UCase(strNomefile), 120, HorizontalAlignment.Center)
        ListView1.Columns.Add(UCase(strSeriale), 120, HorizontalAlignment.Center)
        ListView1.Columns.Add(UCase(strTotCicli), 120, HorizontalAlignment.Center)
        ListView1.Columns.Add(UCase(strTipoCiclo), 150, HorizontalAlignment.Center)
        ListView1.Columns.Add(UCase(strEsitoCiclo), 100, HorizontalAlignment.Center)
        For i = 0 To BrowsingHL.Count - 1
            ' The ID column counts from 1; each lista_add call below fills the next column of this
            ' new item.
            ListView1.Items.Add(i + 1)

            ' File name and outcome come from LOG_Summary; serial, cycle count and cycle type come
            ' from the header at the same index.
            lista_add_str(LOG_Summary.Items(i).LogName)
            lista_add_str(BrowsingHL.Items(i).AC_SerialNumber)
            lista_add_num(BrowsingHL.Items(i).AC_TotCicli, 0)
            lista_add_str(myFaseCiclo.NomeCiclo(BrowsingHL, i))
            lista_add_str(LOG_Summary.Items(i).Outcome)
        Next i
        ListView1.Enabled = True
        ListView1.MultiSelect = False

    End Sub
    ''' <summary>
    ''' Reads one log into HL, SL and SIGND by acting on each six-character tag until a tag is
    ''' unknown, a record fails to build or the file ends.
    ''' </summary>
    Sub carica_dati(ByVal Path As String)

        Dim head As New HeaderData
        Dim st As New StdlinData
        Dim sign As New SignedData
        Dim myBin(255) As Byte

        Dim stTAG As String
        Dim fs As FileStream
        Dim lettore As BinaryReader

        Dim BadData As Boolean
        Dim myerror As Boolean

        ' legge un file dall'hard disk
        fs = New FileStream(Path, FileMode.Open, FileAccess.Read)

        ' svuota tutti i vettori
        HL.Clear()
        ' Together with HL above, the lists are emptied first so records of a previously loaded
        ' file never mix with this one.
        SL.Clear()
        SIGND.Clear()

        fs.Position = 0
        lettore = New BinaryReader(fs)
        BadData = False
        myerror = False
        ' At the end of the file ReadChars returns fewer than six characters, the tag matches
        ' nothing and the Else branch ends the loop; this is the normal way out and it leaves
        ' myerror False.
        Do Until BadData
            ' legge il tag del record
            stTAG = New String(lettore.ReadChars(6))
            If stTAG = "HEADER" Then
                ' legge i restanti 77 bytes dell'header
                myBin = lettore.ReadBytes(HeaderData.TOTALBYTE)
                ' A negative result from BuildData stops reading and raises the warning below;
                ' records already added are kept.
                If head.BuildData(myBin) < 0 Then
                    BadData = True
                    ' report error
                    myerror = True
                Else
                    ' agginge l'header al vettore
                    HL.Add(head)
                End If
            ElseIf stTAG = "STDLIN" Then
                ' legge 43 bytes dal file
                myBin = lettore.ReadBytes(StdlinData.TOTALBYTE)
                If st.BuildData(myBin) < 0 Then
                    ' report error
                    BadData = True
                    myerror = True
                Else
                    ' A header whose Data is zero is given a date through SetDataFromStdlin, taken
                    ' from the STDLIN record just read.
                    If HL.Count > 0 And HL.Items(HL.Count - 1).Data = 0 Then
                        HL.Items(HL.Count - 1).SetDataFromStdlin(st)
                    End If
                    SL.Add(st)
                End If


            ElseIf stTAG = "SIGNED" Then
                ' legge 10 bytes dal file
                myBin = lettore.ReadBytes(SignedData.TOTALBYTE)
                ' Signed records are added whatever BuildData returns; SignerToPrint and
                ' ValidationToPrint later look only at the last one.
                sign.BuildData(myBin)
                SIGND.Add(sign)
            Else
                BadData = True
            End If


        Loop
        lettore.Close()
        fs.Close()

        ' HL needs at least one header here; the first character of its FW_SERIES picks the
        ' heading text, and any unlisted character gives the program's own name.
        Dim sigla As String = HL.Items(0).FW_SERIES.Substring(0, 1)

        Select Case sigla
            Case "E"
                strCompany = "QUADETOR"
            Case "U"
                strCompany = "RALRELIA"
            Case "T"
                strCompany = "ELRILOR Industries"
            Case "H"
                strCompany = "WelveNex"
            Case Else
                strCompany = "LOG-Viewer"
        End Select

        ' The warning comes once, after the file is closed, and the data read before the bad
        ' record is still kept and shown.
        If myerror Then
            MsgBox("Si è verificato un errore durante la lettura del file" & Chr(13) & Chr(10) & _
                    "I dati potrebbero essere incompleti", vbInformation, titolo_applicazione)
        End If

    End Sub
    ''' <summary>
    ''' Sets up the eight-column single-file view; LanguageLoad counts columns to tell this view (8)
    ''' from the folder view (6).
    ''' </summary>
    Private Sub InitList()

        ListView1.Clear()
        ListView1.View = View.Details
        ListView1.Columns.Add("STATUS", 110, HorizontalAlignment.Left)
        ListView1.Columns.Add(UCase(strData), 150, HorizontalAlignment.Center)
        ListView1.Columns.Add(UCase(strTimeleft), 90, HorizontalAlignment.Center)
        ListView1.Columns.Add("T1", 45, HorizontalAlignment.Center)
        ListView1.Columns.Add("T2", 45, HorizontalAlignment.Center)
        ListView1.Columns.Add("P1", 45, HorizontalAlignment.Center)
        ListView1.Columns.Add(UCase(strVrete), 50, HorizontalAlignment.Center)
        ListView1.Columns.Add(UCase(strAllarme), 90, HorizontalAlignment.Center)

        lblCiclo.Visible = True
        ' The cycle name comes from the first header, so HL must not be empty when this runs.
        lblCiclo.Text = myFaseCiclo.NomeCiclo(HL, 0)


    End Sub
    ''' <summary>
    ''' Adds one ListView row for SL record i, in the column order set by InitList.
    ''' </summary>
    Private Sub nuova_riga(ByVal i As Integer)

        lista_new_line(i)
        ' lista_new_line must come first, since every lista_add call appends to the last item in
        ' the list.
        lista_add_str(ConvertBinaryDataToString(SL.Items(i).Data))
        lista_add_str(ConvertiTimeleft(i))
        ' Raw values are scaled before display: T1 of 12150 shows as 121.50, P1 of -850 as -0.850
        ' and Vrete of 2305 as 230.5.
        lista_add_num(SL.Items(i).T1 / 100, 2)
        lista_add_num(SL.Items(i).T2 / 100, 2)
        lista_add_num(SL.Items(i).P1 / 1000, 3)
        lista_add_num(SL.Items(i).Vrete / 10, 1)

        lista_add_str(myFaseCiclo.GetAllarme(SL.Items(i).Allarme))

    End Sub
    ''' <summary>
    ''' Text for the signer column: the signer name from the last SIGNED record when its CRC check
    ''' passes, otherwise empty. Callers must make sure SIGND is not empty.
    ''' </summary>
    Function SignerToPrint() As String
        ' A signer field of eight ampersands marks a record with no signer.
        If SIGND.Items(SIGND.Count - 1).strSigner = "&&&&&&&&" Then
            Return ""
        Else
            If SIGND.Items(SIGND.Count - 1).ControlloCRC Then
                Return SIGND.Items(SIGND.Count - 1).strSigner
            Else
                Return ""
            End If
        End If

    End Function
    ''' <summary>
    ''' Same three cases as SignerToPrint, mapped to the localized not-validated, signed-by and
    ''' bad-signature texts.
    ''' </summary>
    Function ValidationToPrint() As String
        If SIGND.Items(SIGND.Count - 1).strSigner = "&&&&&&&&" Then
            Return strNotValidated
        Else
            If SIGND.Items(SIGND.Count - 1).ControlloCRC Then
                Return strSign
            Else
                Return strSignErr
            End If
        End If

    End Function
    ''' <summary>
    ''' Appends a row with the validation text in column 1 and the signer in the last of the eight
    ''' columns, leaving the others blank.
    ''' </summary>
    Private Sub sign_report()
        ListView1.Items.Add(" ")
        ListView1.Items(ListView1.Items.Count - 1).SubItems.Add(ValidationToPrint)
        ListView1.Items(ListView1.Items.Count - 1).SubItems.Add("")
        ListView1.Items(ListView1.Items.Count - 1).SubItems.Add("")
        ListView1.Items(ListView1.Items.Count - 1).SubItems.Add("")
        ListView1.Items(ListView1.Items.Count - 1).SubItems.Add("")
        ListView1.Items(ListView1.Items.Count - 1).SubItems.Add("")
        ListView1.Items(ListView1.Items.Count - 1).SubItems.Add(SignerToPrint)

    End Sub

    ''' <summary>
    ''' TimeLeft is treated as hundredths of a second and shown as 00:mm:ss; hours stay 00, so
    ''' minutes can go past 59. TimeLeft 12345 gives min 2 and sec 3, shown as 00:02:03.
    ''' </summary>
    Public Function ConvertiTimeleft(ByVal i As Integer) As String
        Dim ore, min, sec As String
        Dim conv As String = ""
        ore = "00"
        min = Int(SL.Items(i).TimeLeft / 6000)
        sec = Int(SL.Items(i).TimeLeft / 100 - min * 60)

        ' min and sec are strings holding whole numbers; comparing them with 10 converts them back
        ' to numbers, and single digits get a leading zero.
        If min < 10 Then min = "0" & min
        If sec < 10 Then sec = "0" & sec

        conv = ore & ":" & min & ":" & sec
        Return conv
    End Function
    ''' <summary>
    ''' Maps any non-zero value to ON and zero to OFF, returning the text through the ByRef
    ''' argument.
    ''' </summary>
    Sub convert_one_in_on(ByVal value As Integer, ByRef text As String)
        If value <> 0 Then text = "ON" Else text = "OFF"
    End Sub
    Public Sub lista_new_line(ByVal i As Integer)
        ' Starts a new row whose first column is the phase name built from the record's step and
        ' substep.
        ListView1.Items.Add(myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep))
    End Sub
    Public Sub lista_add_str(ByVal s As String)
        ListView1.Items(ListView1.Items.Count - 1).SubItems.Add(s)
    End Sub
    ''' <summary>
    ''' Appends n to the last row with dec decimal places; a dec outside 0 to 3 appends nothing, so
    ''' callers pass only those four values to keep the columns aligned.
    ''' </summary>
    Sub lista_add_num(ByVal n As Double, ByVal dec As Integer)
        Select Case dec
            Case 0
                ' These formats keep at least one integer digit, so 0.5 with two decimals shows as
                ' 0.50.
                ListView1.Items(ListView1.Items.Count - 1).SubItems.Add(n.ToString("##0"))
            Case 1
                ListView1.Items(ListView1.Items.Count - 1).SubItems.Add(n.ToString("##0.0"))
            Case 2
                ListView1.Items(ListView1.Items.Count - 1).SubItems.Add(n.ToString("##0.00"))
            Case 3
                ListView1.Items(ListView1.Items.Count - 1).SubItems.Add(n.ToString("##0.000"))
        End Select
    End Sub
    ''' <summary>
    ''' Fills the single-file view from SL and adds the signature row when the file had SIGNED
    ''' records; with Modo_Utente True nothing is added.
    ''' </summary>
    Private Sub BuildList(Optional ByVal Modo_Utente As Boolean = False)
        Dim sl_indx As Integer
        If Modo_Utente = False Then
            For sl_indx = 0 To SL.Count - 1
                nuova_riga(sl_indx)
            Next
            'inserimento della riga contenenete i dati del tecnico che ha firmato il report
            If SIGND.Count <> 0 Then sign_report()
        Else

        End If
    End Sub

    Private Sub MenuItem_File_Apri_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_File_Apri.Click
        OpenFile()
    End Sub

    ''' <summary>
    ''' End stops the program at once.
    ''' </summary>
    Private Sub MenuItem_File_Esci_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_File_Esci.Click
        End
    End Sub

    Private Sub MenuItem_Seleziona_Folder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_Seleziona_Folder.Click
        FolderSelect()
        lblCiclo.Visible = False
    End Sub
    ''' <summary>
    ''' Turns a count of seconds into dd/MM/yyyy HH:mm:ss; 0 gives 01/01/1970 00:00:00. Every year
    ''' divisible by four is treated as a leap year.
    ''' </summary>
    Public Function ConvertBinaryDataToString(ByVal binarydata As Long) As String

        Dim dtstr As String = ""
        Dim dt As Integer
        Dim mo As Integer
        Dim ye As Integer
        Dim m1 As Integer
        Dim m2 As Integer
        Dim h As String
        Dim mi As String
        Dim sec As String
        Dim d As Integer
        Dim d1 As Integer
        Dim d2 As Integer
        Dim d3 As Integer
        Dim shift As Integer
        Dim seconds As Integer = 0
        Dim minutes As Integer = 0
        Dim hours As Integer = 0
        Dim daysmonth(13) As Integer
        Dim daystr As String = ""
        Dim mostr As String = ""
        Dim totDays As Integer = 0
        Dim totMinutes As Integer = 0
        Dim totHours As Integer = 0

        'definitione dei giorni nel mese
        ' daysmonth(k) is the 0-based day of a common year on which month k+1 starts.
        ' daysmonth(12) = 365 closes the table.
        daysmonth(0) = 0
        daysmonth(1) = 31
        daysmonth(2) = 59
        daysmonth(3) = 90
        daysmonth(4) = 120
        daysmonth(5) = 151
        daysmonth(6) = 181
        daysmonth(7) = 212
        daysmonth(8) = 243
        daysmonth(9) = 273
        daysmonth(10) = 304
        daysmonth(11) = 334
        daysmonth(12) = 365

        'Cambio dell'unità di tempo da secondi a minuti
        totMinutes = Int(binarydata / 60)
        ' Each step splits a count into whole larger units and a remainder, ending with totDays
        ' whole days and the time of day in hours, minutes and seconds.
        seconds = Int(binarydata - (60 * totMinutes))

        'Cambio dell'unità di tempo da minuti a ore
        totHours = Int(totMinutes / 60)
        ' 3725 gives totMinutes 62, seconds 5, totHours 1 and minutes 2, printed as 01:02:05.
        minutes = totMinutes - (60 * totHours)
        'cambio dell'unità di tempo da ore a giorni
        totDays = Int(totHours / 24)
        hours = totHours - (24 * totDays)


        'Ora inizio calcolo del calendario
        d1 = totDays + 365 + 366
        ' m1 is the number of leap days already passed: one per full block, plus one when the day
        ' within the block (m2) is on or after day 60, past 29 February of the block's first year.
        m1 = Int(d1 / (365 * 4 + 1))
        m2 = d1 Mod (365 * 4 + 1)
        If m2 >= (31 + 29) Then
            m1 = m1 + 1
        End If

        d2 = d1 - m1
        d3 = Int(d2 / 365)
        ' d is the 0-based day within the year, found by taking away d3 years of 365 days and the
        ' m1 leap days.
        d = d1 - d3 * 365 - m1

        ' 2100 is the first non leap year after 1900
        ' Gestione anno interno
        If (m2 <= 365) And (m2 >= (31 + 29)) Then
            d = d + 1
        End If

        ' ye counts years from 1900, so a d3 of 2 gives 70, printed as 1970.
        ye = d3 + 68

        ' The loop walks back from December until the month start shift is at or below d; from
        ' March on the start moves one day later in leap years. Example: totDays 789 gives d1
        ' 1520, m1 1, m2 59, d3 4, d 59 and ye 72; the loop stops at mo 1 with shift 31, so dt is
        ' 29 and the date is 29/02/1972.
        mo = 13
        shift = 366
        Do While d < shift
            mo = mo - 1
            shift = daysmonth(mo)
            If (mo >= 2) And (ye Mod 4 = 0) Then
                shift = shift + 1
            End If
        Loop
        ' dt is the 1-based day of the month and mo the 0-based month, made 1-based below.
        dt = d - shift + 1

        If hours < 10 Then
            h = "0" & hours
        Else
            h = hours
        End If

        If minutes < 10 Then
            mi = "0" & minutes
        Else
            mi = minutes
        End If

        If seconds < 10 Then
            sec = "0" & seconds
        Else
            sec = seconds
        End If

        mo = mo + 1

        If mo.ToString.Length < 2 Then
            mostr = "0" & mo.ToString
        Else
            mostr = mo.ToString
        End If

        If dt.ToString.Length < 2 Then
            daystr = "0" & dt.ToString
        Else
            daystr = dt.ToString
        End If

        ' Callers take Substring(0, 10) of this string to get the date alone, which relies on the
        ' two-digit day and month padding above.
        dtstr = daystr & "/" & mostr & "/" & (1900 + ye) & " " & h & ":" & mi & ":" & sec

        ConvertBinaryDataToString = dtstr
    End Function

    ''' <summary>
    ''' Writes the HTML report, in iso-8859-1, to the Path set by elaboraDati, overwriting any
    ''' earlier one. Errors while writing are swallowed, and fr_browser is shown either way.
    ''' </summary>
    Private Sub MenuOpzioni_Modo_Utente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpzioni_Modo_Utente.Click
        Dim index As Integer = 0

        ' Per creare e scrivere all'interno del file html del report di impianto
        elaboraDati()
        ' elaboraDati, called just above, sets Path and fills strHtml; the write below depends on
        ' both.
        Try


            ' Create a file to write to.
            Using sw As New StreamWriter(Path, False, System.Text.Encoding.GetEncoding("iso-8859-1"))

                ' Each entry of strHtml becomes one line of the file, in the order elaboraDati
                ' added them.
                For index = 0 To strHtml.Count - 1
                    sw.WriteLine(strHtml.Item(index).ToString)
                Next

                sw.Close()
            End Using
        Catch

        Finally
            ' Setting the three builders to Nothing makes the next elaboraDati create fresh ones;
            ' otherwise new lines and cells would be appended after this report's.
            strHtml = Nothing

            TabellaPdf = Nothing
            int_pdf = Nothing

            fr_browser.Show()
        End Try

    End Sub

    ''' <summary>
    ''' Builds one report from HL, SL and SIGND into strHtml, int_pdf and TabellaPdf. It walks SL
    ''' once and writes only chosen rows per phase: P1 peaks and troughs, phase boundaries and rows
    ''' spaced in time, stopping at the first alarm. HL and SL must hold a loaded file.
    ''' </summary>
    Sub elaboraDati()
        Dim index As Integer
        Dim riga As String = " "
        Dim i, pos, index_max As Integer
        Dim head_Time As String
        Dim Pmax_prev, Pmin_prev As Double
        Dim tempo As String


        ' strFilename is empty only when nothing has set it yet; the folder click's selection then
        ' names the report.
        If strFilename = "" Then strFilename = strNomeFileSel
        ' Pmax_prev holds the highest P1/1000 seen in heating phases and Pmin_prev the lowest seen
        ' in vacuum phases. A row is picked only when it reaches these starting values. Heating
        ' resets Pmin_prev to -0.84 and vacuum resets Pmax_prev to 0.3, so each kind of phase
        ' starts a fresh search.
        Pmax_prev = 0.3
        Pmin_prev = -0.86

        'Eliminazione dell'estensione e dei campi di directory dal nome
        pos = strFilename.LastIndexOfAny({"\"c, "/"c}) + 1
        ' pos is the first character after the last "\" or "/", and index_max drops a 4-character
        ' extension. "C:\logs\cycle12.log" gives pos 8 and index_max 7, so the report is
        ' cycle12.htm in the program folder.
        index_max = strFilename.Length - pos - 4 ' l'ultimo -4 è per l'eliminazione dell'estensione .log
        'ora path ha solo il suo nome senza il path e la sua estensione
        Path = System.Windows.Forms.Application.StartupPath & "\" & strFilename.Substring(pos, index_max) & ".htm"

        '  valori di inizializzazione


        tempo = "&nbsp&nbsp&nbsp&nbsp"

        index = 0

        ' The builders live on the form and are only recreated once a caller has set them to
        ' Nothing, so each call adds to whatever they already hold.
        If IsNothing(TabellaPdf) Then TabellaPdf = New PdfPTable(8)

        If IsNothing(int_pdf) Then int_pdf = New Phrase

        If IsNothing(strHtml) Then strHtml = New Phrase

        strHtml.Add("<!DOCTYPE HTML PUBLIC -//W3C//DTD HTML 4.01 Transitional//EN" & ">")
        strHtml.Add("<html>")

        strHtml.Add("<meta http-equiv= Content-Type content=text/html; charset=iso-8859-1" & ">")
        strHtml.Add("<link href=css/table.css rel=stylesheet type=text/css >")
        strHtml.Add("</head>")

        strHtml.Add("<br>")
        strHtml.Add("<h1>" & strCompany & "</h1><br>")

        ' First two PDF heading lines; the second ends with the date part of the first record, the
        ' first 10 characters of dd/MM/yyyy.
        int_pdf.Add(strSeriale & HL.Items(0).AC_SerialNumber & "    " & strNomeFW & HL.Items(0).FW_SERIES & "    " & strFWRelease & HL.Items(0).FW_RELEASE & Environment.NewLine)
        int_pdf.Add(strTotCicli & HL.Items(0).AC_TotCicli.ToString & "    " & strTipoCiclo & myFaseCiclo.NomeCiclo(HL, 0) & "    " & strData & ":" & ConvertBinaryDataToString(SL.Items(0).Data).Substring(0, 10) & Environment.NewLine)

        ' Index 3 is French, whose heading labels are swapped for their entity forms. The file
        ' itself is written in iso-8859-1, the charset the page declares.
        If Not cmbLingua.SelectedIndex = 3 Then

            strHtml.Add("<br>")
            strHtml.Add("<h2>" & strSeriale & HL.Items(0).AC_SerialNumber & tempo & strNomeFW & HL.Items(0).FW_SERIES & tempo & strFWRelease & HL.Items(0).FW_RELEASE & "</h2><br>")
            strHtml.Add("<h2>" & strTotCicli & HL.Items(0).AC_TotCicli & tempo & strTipoCiclo & myFaseCiclo.NomeCiclohtml(HL, 0) & tempo & strData & ":" & ConvertBinaryDataToString(SL.Items(0).Data).Substring(0, 10) & "</h2><br>")
        Else

            strHtml.Add("<br>")
            strHtml.Add("<h2>" & strSerialeHtml & HL.Items(0).AC_SerialNumber & tempo & strNomeFW & HL.Items(0).FW_SERIES & tempo & strFWReleaseHtml & HL.Items(0).FW_RELEASE & "</h2><br>")
            strHtml.Add("<h2>" & strTotCicliHtml & HL.Items(0).AC_TotCicli & tempo & strTipoCiclo & myFaseCiclo.NomeCiclohtml(HL, 0) & tempo & strData & ":" & ConvertBinaryDataToString(SL.Items(0).Data).Substring(0, 10) & "</h2><br>")
        End If

        ' A cycle named VACUUM TEST gets no temperature line, so int_pdf keeps two lines instead
        ' of three, which MakePDF checks. Index 1 of Massimali is printed as the maximum and index
        ' 0 as the minimum, both divided by 100.
        If myFaseCiclo.NomeCiclohtml(HL, 0) <> "VACUUM TEST" Then
            strHtml.Add("<h2>" & "Steril. temp. max: " & Format(SL.Massimali()(1) / 100, "###.00") & "&degC" & tempo & "Steril. temp. min: " & Format(SL.Massimali()(0) / 100, "###.00") & "&degC</h2><br>")
            int_pdf.Add("Steril. temp. max: " & Format(SL.Massimali()(1) / 100, "###.00") & "°C    " & "Steril. temp. min: " & Format(SL.Massimali()(0) / 100, "###.00") & "°C" & Environment.NewLine)
        End If

        strHtml.Add("<table rules=all>")
        head_Time = "<tr><th>" & strOra & "</th><th>" & strTimeleft & "</th><th>T1</th><th>T2</th><th>P1</th><th>" & strVrete & "</th><th>" & strFaseCiclo & "</th><th>" & strAllarme & "</th></tr>"

        ' creTabPdf(-1) sets the column widths and the header row before any data row is added.
        creTabPdf(-1)
        strHtml.Add(head_Time)
        strHtml.Add("<rules  all>")
        ' Each branch below spots the first row of a phase by comparing row i's phase name with
        ' that of row i - 1.
        For i = 0 To SL.Count - 1
            ' The first row with alarm text is written as it is and ends the walk, so nothing
            ' after an alarm appears in the report.
            If myFaseCiclo.GetAllarme(SL.Items(i).Allarme) <> "" Then

                riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(i).Data) & "</td>" & _
                    "<td align = center>" & ConvertiTimeleft(i) & "</td>" & _
                    "<td align = center>" & Format((SL.Items(i).T1 / 100), "###.00") & "</td>" & _
                    "<td align = center>" & Format((SL.Items(i).T2 / 100), "###.00") & "</td>" & _
                    "<td align = center>" & Format((SL.Items(i).P1 / 1000), "#0.000") & "</td>" & _
                    "<td align = center>" & Format((SL.Items(i).Vrete / 10), "###.00") & "</td>" & _
                    "<td align = center>" & myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) & "</td>" & _
                    "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(i).Allarme) & "</td></tr>"

                creTabPdf(i)
                strHtml.Add(riga)
                Exit For
            Else
                ' Heating rows only track the highest P1. Nothing is written until the first row
                ' of the next phase. Pmax_prev is not reset between HEATING 1 and HEATING 2, so the
                ' peak carries across both.
                If myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) = "HEATING 1" Or myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) = "HEATING 2" Then 'Variazione per l'impegna 

                    '-----MASSIMO-------
                    Pmin_prev = -0.84

                    ' Uses >=, so among equal peaks the latest row wins. With Pmax_prev at 0.3, P1
                    ' values 250, 400 and 400 pick the third row.
                    If SL.Items(i).P1 / 1000 >= Pmax_prev Then
                        Pmax_prev = SL.Items(i).P1 / 1000
                        index = i
                    End If
                    ' At the first row of HEATING 1 or HEATING 2 the row at index is written: the
                    ' last peak or trough picked before, or this row if it just set a new peak.
                    If myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) <> _
                            myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) Then

                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(index).Data) & "</td>" & _
                        "<td align = center>" & ConvertiTimeleft(index) & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).T1 / 100), "###.00") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).T2 / 100), "###.00") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).P1 / 1000), "#0.000") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).Vrete / 10), "###.00") & "</td>" & _
                        "<td align = center>" & myFaseCiclo.GetNome(SL.Items(index).UB_CycleStep, SL.Items(index).UB_CycleSubStep) & "</td>" & _
                        "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(index).Allarme) & "</td></tr>"

                        creTabPdf(index)
                        strHtml.Add(riga)
                    End If

                ElseIf myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) = "HEATING 3" Then 'Variazione per l'impegna 
                    ' HEATING 3 does not move index; its first row writes whichever row the
                    ' earlier phases picked last.
                    If myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) <> _
                            myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) Then


                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(index).Data) & "</td>" & _
                        "<td align = center>" & ConvertiTimeleft(index) & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).T1 / 100), "###.00") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).T2 / 100), "###.00") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).P1 / 1000), "#0.000") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).Vrete / 10), "###.00") & "</td>" & _
                        "<td align = center>" & myFaseCiclo.GetNome(SL.Items(index).UB_CycleStep, SL.Items(index).UB_CycleSubStep) & "</td>" & _
                        "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(index).Allarme) & "</td></tr>"

                        creTabPdf(index)
                        strHtml.Add(riga)
                    End If

                ElseIf myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) = "VACUUM 2" Or _
                       myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) = "VACUUM 3" Then
                    ' Vacuum rows track the lowest P1 with <=, so a row qualifies only at or below
                    ' Pmin_prev: in the first vacuum, P1 -870 gives -0.87 and is picked, while
                    ' -850 gives -0.85 and is not.
                    Pmax_prev = 0.3
                    If SL.Items(i).P1 / 1000 <= Pmin_prev Then
                        Pmin_prev = SL.Items(i).P1 / 1000
                        index = i
                    End If

                    If myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) <> _
                            myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) Then

                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(index).Data) & "</td>" & _
                        "<td align = center>" & ConvertiTimeleft(index) & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).T1 / 100), "###.00") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).T2 / 100), "###.00") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).P1 / 1000), "#0.000") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).Vrete / 10), "###.00") & "</td>" & _
                        "<td align = center>" & myFaseCiclo.GetNome(SL.Items(index).UB_CycleStep, SL.Items(index).UB_CycleSubStep) & "</td>" & _
                        "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(index).Allarme) & "</td></tr>"
                        creTabPdf(index)
                        strHtml.Add(riga)
                    End If

                ElseIf myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) = "VACUUM 1" Then
                    ' VACUUM 1 follows the same trough rule as VACUUM 2 and VACUUM 3.
                    Pmax_prev = 0.3
                    If SL.Items(i).P1 / 1000 <= Pmin_prev Then
                        Pmin_prev = SL.Items(i).P1 / 1000
                        index = i
                    End If

                    If myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) <> _
                            myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) Then

                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(index).Data) & "</td>" & _
                        "<td align = center>" & ConvertiTimeleft(index) & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).T1 / 100), "###.00") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).T2 / 100), "###.00") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).P1 / 1000), "#0.000") & "</td>" & _
                        "<td align = center>" & Format((SL.Items(index).Vrete / 10), "###.00") & "</td>" & _
                        "<td align = center>" & myFaseCiclo.GetNome(SL.Items(index).UB_CycleStep, SL.Items(index).UB_CycleSubStep) & "</td>" & _
                        "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(index).Allarme) & "</td></tr>"

                        creTabPdf(index)
                        strHtml.Add(riga)
                    End If

                ElseIf myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) = "STERILIZATION" Then

                    ' Entering sterilization writes the last row of the previous phase and this
                    ' first row, then keeps index on the last written row.
                    If myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) <> _
                            myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) Then
                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(i - 1).Data) & "</td>" & _
                      "<td align = center>" & ConvertiTimeleft(i - 1) & "</td>" & _
                      "<td align = center>" & Format((SL.Items(i - 1).T1 / 100), "###.00") & "</td>" & _
                      "<td align = center>" & Format((SL.Items(i - 1).T2 / 100), "###.00") & "</td>" & _
                      "<td align = center>" & Format((SL.Items(i - 1).P1 / 1000), "#0.000") & "</td>" & _
                      "<td align = center>" & Format((SL.Items(i - 1).Vrete / 10), "###.00") & "</td>" & _
                      "<td align = center>" & myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) & "</td>" & _
                      "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(i - 1).Allarme) & "</td></tr>"


                        strHtml.Add(riga)
                        creTabPdf(i - 1)

                        index = i
                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(index).Data) & "</td>" & _
                      "<td align = center>" & ConvertiTimeleft(index) & "</td>" & _
                      "<td align = center>" & Format((SL.Items(index).T1 / 100), "###.00") & "</td>" & _
                      "<td align = center>" & Format((SL.Items(index).T2 / 100), "###.00") & "</td>" & _
                      "<td align = center>" & Format((SL.Items(index).P1 / 1000), "#0.000") & "</td>" & _
                      "<td align = center>" & Format((SL.Items(index).Vrete / 10), "###.00") & "</td>" & _
                      "<td align = center>" & myFaseCiclo.GetNome(SL.Items(index).UB_CycleStep, SL.Items(index).UB_CycleSubStep) & "</td>" & _
                      "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(index).Allarme) & "</td></tr>"


                        strHtml.Add(riga)
                        creTabPdf(index)

                    Else
                        ' Inside the phase a row is written once TimeLeft has dropped at least 60
                        ' seconds below the last written row: with that row at 30000, the next one
                        ' written is the first at 24000 or less.
                        If SL.Items(i).TimeLeft / 100 <= SL.Items(index).TimeLeft / 100 - 60 Then
                            riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(i).Data) & "</td>" & _
                                   "<td align = center>" & ConvertiTimeleft(i) & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).T1 / 100), "###.00") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).T2 / 100), "###.00") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).P1 / 1000), "#0.000") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).Vrete / 10), "###.00") & "</td>" & _
                                   "<td align = center>" & myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) & "</td>" & _
                                   "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(i).Allarme) & "</td></tr>"

                            creTabPdf(i)
                            strHtml.Add(riga)
                            index = i
                        End If
                    End If

                    'DRYING
                ElseIf myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) = "DRYING" Then
                    If myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) <> _
                    myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) Then
                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(i - 1).Data) & "</td>" & _
                                       "<td align = center>" & ConvertiTimeleft(i - 1) & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(i - 1).T1 / 100), "###.00") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(i - 1).T2 / 100), "###.00") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(i - 1).P1 / 1000), "#0.000") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(i - 1).Vrete / 10), "###.00") & "</td>" & _
                                       "<td align = center>" & myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) & "</td>" & _
                                       "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(i - 1).Allarme) & "</td></tr>"

                        strHtml.Add(riga)
                        creTabPdf(i - 1)
                        index = i

                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(index).Data) & "</td>" & _
                                       "<td align = center>" & ConvertiTimeleft(index) & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).T1 / 100), "###.00") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).T2 / 100), "###.00") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).P1 / 1000), "#0.000") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).Vrete / 10), "###.00") & "</td>" & _
                                       "<td align = center>" & myFaseCiclo.GetNome(SL.Items(index).UB_CycleStep, SL.Items(index).UB_CycleSubStep) & "</td>" & _
                                       "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(index).Allarme) & "</td></tr>"


                        strHtml.Add(riga)
                        creTabPdf(index)

                    Else
                        ' Same spacing rule as sterilization, with 90 seconds for drying.
                        If SL.Items(i).TimeLeft / 100 <= SL.Items(index).TimeLeft / 100 - 90 Then
                            riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(i).Data) & "</td>" & _
                                   "<td align = center>" & ConvertiTimeleft(i) & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).T1 / 100), "###.00") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).T2 / 100), "###.00") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).P1 / 1000), "#0.000") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).Vrete / 10), "###.00") & "</td>" & _
                                   "<td align = center>" & myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) & "</td>" & _
                                   "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(i).Allarme) & "</td></tr>"
                            creTabPdf(i)
                            strHtml.Add(riga)
                            index = i
                        End If
                    End If

                ElseIf myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) = "HOLDING 2" Then
                    ' HOLDING 2 writes only its own first row at entry, then rows spaced at least
                    ' 30 seconds apart.
                    If myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) <> _
                    myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) Then
                        index = i
                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(index).Data) & "</td>" & _
                                   "<td align = center>" & ConvertiTimeleft(index) & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(index).T1 / 100), "###.00") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(index).T2 / 100), "###.00") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(index).P1 / 1000), "#0.000") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(index).Vrete / 10), "###.00") & "</td>" & _
                                   "<td align = center>" & myFaseCiclo.GetNome(SL.Items(index).UB_CycleStep, SL.Items(index).UB_CycleSubStep) & "</td>" & _
                                   "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(index).Allarme) & "</td></tr>"
                        creTabPdf(index)
                        strHtml.Add(riga)


                    Else
                        If SL.Items(i).TimeLeft / 100 <= SL.Items(index).TimeLeft / 100 - 30 Then
                            riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(i).Data) & "</td>" & _
                                   "<td align = center>" & ConvertiTimeleft(i) & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).T1 / 100), "###.00") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).T2 / 100), "###.00") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).P1 / 1000), "#0.000") & "</td>" & _
                                   "<td align = center>" & Format((SL.Items(i).Vrete / 10), "###.00") & "</td>" & _
                                   "<td align = center>" & myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) & "</td>" & _
                                   "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(i).Allarme) & "</td></tr>"
                            creTabPdf(i)
                            strHtml.Add(riga)
                            index = i
                        End If
                    End If
                    'Fase 1 diffrenziata per raggiungimento animato
                ElseIf myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) = "HOLDING 1" Then
                    ' HOLDING 1 writes the previous phase's last row and its own first row at
                    ' entry, then rows spaced at least 90 seconds apart.
                    If myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) <> _
                    myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) Then
                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(i - 1).Data) & "</td>" & _
                                       "<td align = center>" & ConvertiTimeleft(i - 1) & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(i - 1).T1 / 100), "###.00") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(i - 1).T2 / 100), "###.00") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(i - 1).P1 / 1000), "#0.000") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(i - 1).Vrete / 10), "###.00") & "</td>" & _
                                       "<td align = center>" & myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) & "</td>" & _
                                       "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(i - 1).Allarme) & "</td></tr>"

                        strHtml.Add(riga)
                        creTabPdf(i - 1)
                        index = i

                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(index).Data) & "</td>" & _
                                       "<td align = center>" & ConvertiTimeleft(index) & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).T1 / 100), "###.00") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).T2 / 100), "###.00") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).P1 / 1000), "#0.000") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).Vrete / 10), "###.00") & "</td>" & _
                                       "<td align = center>" & myFaseCiclo.GetNome(SL.Items(index).UB_CycleStep, SL.Items(index).UB_CycleSubStep) & "</td>" & _
                                       "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(index).Allarme) & "</td></tr>"


                        creTabPdf(index)
                        strHtml.Add(riga)

                    Else
                        If SL.Items(i).TimeLeft / 100 <= SL.Items(index).TimeLeft / 100 - 90 Then
                            riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(i).Data) & "</td>" & _
                             "<td align = center>" & ConvertiTimeleft(i) & "</td>" & _
                             "<td align = center>" & Format((SL.Items(i).T1 / 100), "###.00") & "</td>" & _
                             "<td align = center>" & Format((SL.Items(i).T2 / 100), "###.00") & "</td>" & _
                             "<td align = center>" & Format((SL.Items(i).P1 / 1000), "#0.000") & "</td>" & _
                             "<td align = center>" & Format((SL.Items(i).Vrete / 10), "###.00") & "</td>" & _
                             "<td align = center>" & myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) & "</td>" & _
                             "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(i).Allarme) & "</td></tr>"

                            creTabPdf(i)
                            strHtml.Add(riga)
                            index = i
                        End If

                    End If
                ElseIf myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) = "VACUUM" Then
                    If myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep) <> _
                    myFaseCiclo.GetNome(SL.Items(i - 1).UB_CycleStep, SL.Items(i - 1).UB_CycleSubStep) Then

                        ' At entry to VACUUM the file's first record is written, then this row.
                        ' The HTML cells of row 0 use CStr and lack the fixed decimals of the
                        ' other rows, while its PDF row goes through creTabPdf's formats.
                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(0).Data) & "</td>" & _
                                        "<td align = center>" & ConvertiTimeleft(0) & "</td>" & _
                                        "<td align = center>" & CStr(SL.Items(0).T1 / 100) & "</td>" & _
                                        "<td align = center>" & CStr(SL.Items(0).T2 / 100) & "</td>" & _
                                        "<td align = center>" & CStr(SL.Items(0).P1 / 1000) & "</td>" & _
                                        "<td align = center>" & CStr(SL.Items(0).Vrete / 10) & "</td>" & _
                                        "<td align = center>" & myFaseCiclo.GetNome(SL.Items(0).UB_CycleStep, SL.Items(0).UB_CycleSubStep) & "</td>" & _
                                        "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(0).Allarme) & "</td></tr>"
                        creTabPdf(0)
                        strHtml.Add(riga)


                        index = i
                        riga = "<tr><td align = center>" & ConvertBinaryDataToString(SL.Items(index).Data) & "</td>" & _
                                       "<td align = center>" & ConvertiTimeleft(index) & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).T1 / 100), "###.00") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).T2 / 100), "###.00") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).P1 / 1000), "#0.000") & "</td>" & _
                                       "<td align = center>" & Format((SL.Items(index).Vrete / 10), "###.00") & "</td>" & _
                                       "<td align = center>" & myFaseCiclo.GetNome(SL.Items(index).UB_CycleStep, SL.Items(index).UB_CycleSubStep) & "</td>" & _
                                       "<td align = center>" & myFaseCiclo.GetAllarme(SL.Items(index).Allarme) & "</td></tr>"
                        creTabPdf(index)
                        strHtml.Add(riga)
                    End If
                End If
            End If
        Next



        ' The signature line repeats what sign_report shows in the list, and ValidationToPrint and
        ' SignerToPrint need SIGND not to be empty.
        strHtml.Add("</table>")
        If SIGND.Count <> 0 Then
            riga = "<br><br><h2>" & ValidationToPrint() & " " & SignerToPrint() & "</h2><br>"
            strHtml.Add(riga)
        End If

        strHtml.Add("</body>")
        strHtml.Add("</html>")

    End Sub
    ''' <summary>
    ''' Adds eight cells to TabellaPdf: the localized header row for -1, otherwise record i in the
    ''' same formats as the HTML rows. Each call adds a whole row, so the table never holds a
    ''' partial one.
    ''' </summary>
    Sub creTabPdf(ByVal i As Integer)
        Dim font As iTextSharp.text.Font
        If i = -1 Then

            ' Widths are relative: they add up to 1130, so the time column gets 250/1130, about 22
            ' percent of the table width.
            Dim colWidth() As Integer = {250, 120, 90, 90, 90, 90, 220, 180}
            TabellaPdf.SetWidths(colWidth)
            TabellaPdf.WidthPercentage = 100
            TabellaPdf.DefaultCell.HorizontalAlignment = Element.ALIGN_CENTER

            ' Only the header row uses this 15-point Helvetica; data cells use the table's default
            ' cell font.
            font = New iTextSharp.text.Font(iTextSharp.text.Font.HELVETICA, 15)


            TabellaPdf.AddCell(New Phrase(strOra, font))
            TabellaPdf.AddCell(New Phrase(strTimeleft, font))
            TabellaPdf.AddCell(New Phrase("T1", font))
            TabellaPdf.AddCell(New Phrase("T2", font))
            TabellaPdf.AddCell(New Phrase("P1", font))
            TabellaPdf.AddCell(New Phrase(strVrete, font))
            TabellaPdf.AddCell(New Phrase(strFaseCiclo, font))
            TabellaPdf.AddCell(New Phrase(strAllarme, font))
        Else

            TabellaPdf.AddCell(ConvertBinaryDataToString(SL.Items(i).Data))
            TabellaPdf.AddCell(ConvertiTimeleft(i))
            ' With "###.00" a value below 1 has no leading digit, so 0.5 shows as .50; P1 uses
            ' "#0.000" and keeps one, as 0.500.
            TabellaPdf.AddCell(Format((SL.Items(i).T1 / 100), "###.00"))
            TabellaPdf.AddCell(Format((SL.Items(i).T2 / 100), "###.00"))
            TabellaPdf.AddCell(Format((SL.Items(i).P1 / 1000), "#0.000"))
            TabellaPdf.AddCell(Format((SL.Items(i).Vrete / 10), "###.00"))

            TabellaPdf.AddCell(myFaseCiclo.GetNome(SL.Items(i).UB_CycleStep, SL.Items(i).UB_CycleSubStep))

            TabellaPdf.AddCell(myFaseCiclo.GetAllarme(SL.Items(i).Allarme))

        End If
    End Sub

    ''' <summary>
    ''' Adds the signature as a PDF row in the same layout as sign_report: validation text in the
    ''' second cell, signer in the last.
    ''' </summary>
    Private Sub addSignTabPdf()

        TabellaPdf.AddCell("")
        TabellaPdf.AddCell(ValidationToPrint)
        TabellaPdf.AddCell("")
        TabellaPdf.AddCell("")
        TabellaPdf.AddCell("")
        TabellaPdf.AddCell("")
        TabellaPdf.AddCell("")
        TabellaPdf.AddCell(SignerToPrint)

    End Sub
    ''' <summary>
    ''' Reads the file's access control list, adds one allow or deny rule for account and writes the
    ''' whole list back.
    ''' </summary>
    Public Sub AddFileSecurity(ByVal fileName As String, ByVal account As String, ByVal rights As System.Security.AccessControl.FileSystemRights, ByVal controlType As System.Security.AccessControl.AccessControlType)

        ' Get a FileSecurity object that represents the
        ' current security settings.
        Dim fSecurity As System.Security.AccessControl.FileSecurity = System.IO.File.GetAccessControl(fileName)

        ' Add the FileSystemAccessRule to the security settings.
        fSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(account, rights, controlType))

        ' Set the new access settings.
        System.IO.File.SetAccessControl(fileName, fSecurity)

    End Sub

    ''' <summary>
    ''' Opens the log clicked in the folder view in the single-file view and enables the back
    ''' button.
    ''' </summary>
    Private Sub ListView1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.Click

        ' Any failure, such as a click with no selected item, ends in the catch below.
        Try
            ' Column 1 holds the file name only in the folder view. In the single-file view it
            ' holds a date or the signature text, so opening that path fails and the catch shows
            ' strMessage instead, before strFilename or the lists change.
            strNomeFileSel = ListView1.SelectedItems(0).SubItems(1).Text

            carica_dati(strPath & "\" & strNomeFileSel)
            strFilename = strPath & "\" & strNomeFileSel
            InitList()
            BuildList()

            Btn_Indietro.Visible = True
            MenuOpzioni.Visible = True
            menu_CreaPDF1.Visible = True
            menu_CreaPDF2.Visible = False
            MenuOpzioni_Modo_Utente.Visible = True


        Catch ex As Exception
            MsgBox(strMessage, MsgBoxStyle.Exclamation, strAttenzione)
            ' If the back button is hidden the form stays in its current view; if it is shown, the
            ' single-file view and its menu stay available.
            If Btn_Indietro.Visible = False Then
                Btn_Indietro.Visible = False
            Else
                Btn_Indietro.Visible = True
                MenuOpzioni.Visible = True
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Returns to the folder view by redrawing from the BrowsingHL and LOG_Summary kept from the
    ''' last scan; passing Nothing makes Carica_headers skip rescanning.
    ''' </summary>
    Private Sub Btn_Indietro_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Indietro.Click
        Carica_headers(Nothing, True)
        MenuOpzioni.Visible = True
        MenuOpzioni_Modo_Utente.Visible = False
        menu_CreaPDF1.Visible = False
        menu_CreaPDF2.Visible = True
        Btn_Indietro.Visible = False
        lblCiclo.Visible = False
    End Sub

    Private Sub menu_CreaPDF1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_CreaPDF1.Click
        MakePDF(False)
    End Sub

    ''' <summary>
    ''' Writes one PDF per log: the current file for MPFolder False, every file in LOG_Summary for
    ''' True. Each file is reloaded and passed through elaboraDati, and its PDF is named after the
    ''' serial number and total cycle count in a Report folder under strPath.
    ''' </summary>
    Private Sub MakePDF(ByVal MPFolder As Boolean)
        Dim OutputFile As String = ""
        Dim OutputFolder As String = ""

        Dim nCicloPrint As Integer = 0


        Dim document As Document
        Dim myFont, myBoldFont As iTextSharp.text.Font
        Dim fs As FileStream
        Dim paragraph As Paragraph
        Dim frase As Phrase
        Dim paragraph_sn As Paragraph
        Dim i As Integer

        ' With no folder and no folder summary there is nothing to print.
        If strPath = "" And LOG_Summary.NItems = 0 Then
            Return
        End If

        OutputFolder = strPath & "\Report\"

        If MPFolder = False Then
            nCicloPrint = 0
        Else
            ' nCicloPrint is the last index, so the loop runs NItems times.
            nCicloPrint = LOG_Summary.NItems() - 1
            Form2.ProgressBar1.Value = 0
            Form2.Show()
        End If


        ' A new Document for each file, with margins of 10, 10, 2 and 5 points for left, right,
        ' top and bottom.
        For i = 0 To nCicloPrint
            ' Create a new document.
            document = New Document(PageSize.A4, 10, 10, 2, 5)

            'Eliminazione dell'estensione e dei campi di directory dal nome del file
            If Not (My.Computer.FileSystem.DirectoryExists(strPath & "\Report")) Then
                ' The Report folder is created on first use and checked again on every pass.
                My.Computer.FileSystem.CreateDirectory(strPath & "\Report")
            End If

            ' In folder mode strFilename takes each file in turn and is left on the last one
            ' afterwards.
            If MPFolder Then
                strFilename = strPath & "\" & LOG_Summary.Items(i).LogName
                If nCicloPrint > 0 Then
                    ' Progress is the share of files done: with 5 files nCicloPrint is 4, and i of
                    ' 2 gives 50. A single file sets 100 directly, avoiding a division by zero.
                    Form2.ProgressBar1.Value = (i / nCicloPrint) * 100
                Else
                    Form2.ProgressBar1.Value = 100
                End If
            End If

            ' Reloading the file and rebuilding the report fills TabellaPdf and int_pdf for this
            ' file; the HTML lines elaboraDati also builds are dropped in the Finally.
            carica_dati(strFilename)
            elaboraDati()

            ' Two logs with the same serial number and cycle count produce the same name, and
            ' FileMode.Create lets the later one replace the earlier.
            OutputFile = strPath & "\Report\" & HL.Items(0).AC_SerialNumber & "-" & HL.Items(0).AC_TotCicli.ToString & ".pdf"

            myFont = New iTextSharp.text.Font(iTextSharp.text.Font.HELVETICA, 12)
            myBoldFont = New iTextSharp.text.Font(iTextSharp.text.Font.TIMES_ROMAN, 20)
            Try

                ' Create a new file for output.
                fs = New FileStream(OutputFile, FileMode.Create)
                Using fs

                    ' Obtain a writer instance.
                    PdfWriter.GetInstance(document, fs)

                    ' Open the document - a necessary operation prior to adding any content.

                    document.Open()

                    ' strCompany was set by carica_dati for this file, so each PDF gets the
                    ' heading of its own log.
                    frase = New Phrase(strCompany, myBoldFont)
                    paragraph = New Paragraph(frase)
                    paragraph.Alignment = Element.ALIGN_CENTER
                    document.Add(paragraph)
                    document.Add(New Chunk(Environment.NewLine))

                    ' Leadings of 20, 15 and 10 points space the heading lines; int_pdf must hold
                    ' at least two lines.
                    document.Add(New Paragraph(20, int_pdf.Item(0).ToString, myFont))
                    document.Add(New Paragraph(15, int_pdf.Item(1).ToString, myFont))

                    ' A third line exists only when elaboraDati added the temperature line. Either
                    ' way a blank line is appended and printed last as a spacer before the table.
                    If int_pdf.Count - 1 > 1 Then
                        document.Add(New Paragraph(15, int_pdf.Item(2).ToString, myFont))

                        int_pdf.Add(" ")
                        document.Add(New Paragraph(10, int_pdf.Item(3).ToString, myFont))
                    Else
                        int_pdf.Add(" ")
                        document.Add(New Paragraph(10, int_pdf.Item(2).ToString, myFont))
                    End If

                    ' The table already holds the header row and every row elaboraDati selected
                    ' for this file.
                    document.Add(TabellaPdf)


                    If SIGND.Count <> 0 Then

                        ' ValidationToPrint is upper-cased here, unlike in the HTML signature
                        ' line.
                        paragraph_sn = New Paragraph(New Phrase(ValidationToPrint.ToUpper & " " & SignerToPrint, myFont))
                        paragraph_sn.Alignment = Element.ALIGN_CENTER

                        document.Add(New Chunk(Environment.NewLine))
                        document.Add(paragraph_sn)
                    End If


                    ' Close the document.
                    document.Dispose()

                End Using

            Finally
                ' Clearing the builders makes the next file's elaboraDati start with an empty
                ' table and heading list.
                TabellaPdf = Nothing
                int_pdf = Nothing
                strHtml = Nothing

            End Try

        Next

        ' Closing Form2 also runs in single-file mode, where it was never shown.
        Form2.Close()
        ' Opens the Report folder in Explorer once all files are done. The folder is quoted and
        ' has no closing "\", which Mono's command-line parser would take as an escape.
        System.Diagnostics.Process.Start("explorer.exe", """" & OutputFolder.TrimEnd("\"c) & """")

    End Sub

    ''' <summary>
    ''' Sets every caption and label from cmbLingua.SelectedIndex (0 English, 1 Italian, 2 German, 3
    ''' French, 4 Spanish) and then refreshes whichever view is showing. An index outside 0 to 4
    ''' leaves all texts as they were.
    ''' </summary>
    Public Sub LanguageLoad()


        If cmbLingua.SelectedIndex = 0 Then 'EN

            strLanguage = "EN"

            MenuItem_File_Apri.Text = "Open"
            MenuItem_File_Esci.Text = "Exit"
            MenuItem_Seleziona_Folder.Text = "Select"
            MenuOpzioni.Text = "Options"
            lblLanguage.Text = "Language: "
            MenuOpzioni_Modo_Utente.Text = "Make report"
            menu_CreaPDF1.Text = "Make Log PDF"
            menu_CreaPDF2.Text = "Make folder PDF"

            strNomefile = "File name: "
            strNomeFW = "Firmware:"
            strFWRelease = "Release:"
            strTotCicli = "Total Cycle: "
            strTipoCiclo = "Cycle type: "
            strEsitoCiclo = "Outcome: "
            strSeriale = "Serial Number: "
            strData = "Date"
            strOra = "Time"
            strAllarme = "Alarm"
            strFaseCiclo = "Cycle phase"
            strTimeleft = "Timeleft"
            strVrete = "Vnet"
            strMessage = "Selection here is not permitted"
            strBtn = "Back"
            strAttenzione = "ATTENTION"
            strError = "Cannot open this file"
            strSign = "Evaluated by:"
            strNotValidated = "NOT VALIDATED CYCLE"
            strSignErr = "INVALID SIGNATURE"


        End If

        If cmbLingua.SelectedIndex = 1 Then 'IT
            strLanguage = "IT"

            MenuItem_File_Apri.Text = "Apri"
            MenuItem_File_Esci.Text = "Esci"
            MenuItem_Seleziona_Folder.Text = "Seleziona"
            MenuOpzioni.Text = "Opzioni"
            lblLanguage.Text = "Lingua: "
            MenuOpzioni_Modo_Utente.Text = "Crea report"
            menu_CreaPDF1.Text = "Crea PDF del Log"
            menu_CreaPDF2.Text = "Crea PDF della cartella"

            strNomefile = "Nome file: "
            strNomeFW = "Firmware:"
            strFWRelease = "Release:"
            strTotCicli = "Numero Ciclo: "
            strTipoCiclo = "Tipo Ciclo: "
            strEsitoCiclo = "Esito: "
            strSeriale = "Numero seriale: "
            strData = "Data"
            strOra = "Ora"
            strAllarme = "Allarme"
            strFaseCiclo = "Fase ciclo"
            strTimeleft = "Timeleft"
            strVrete = "Vrete"
            strMessage = "Oggetto non selezionabile"
            strBtn = "Indietro"
            strAttenzione = "ATTENZIONE"
            strError = "Errore nell'apertura del file"
            strSign = "Valutato da:"
            strNotValidated = "CICLO NON VALIDATO"
            strSignErr = "FIRMA NON VALIDA"
        End If

        If cmbLingua.SelectedIndex = 2 Then 'DE
            strLanguage = "DE"

            MenuItem_File_Apri.Text = "Datei Offnen"
            MenuItem_File_Esci.Text = "Ausgang"
            MenuItem_Seleziona_Folder.Text = "Wählen"
            MenuOpzioni.Text = "Optionen"
            lblLanguage.Text = "Sprache: "
            MenuOpzioni_Modo_Utente.Text = "Erstellt Reports"
            menu_CreaPDF1.Text = "Log PDF Erstellen"
            menu_CreaPDF2.Text = "Ordner PDF Erstellen"

            strNomefile = "Dateinamen: "
            strNomeFW = "Firmware:"
            strFWRelease = "Release:"
            strTotCicli = "Zyklus Nummer: "
            strTipoCiclo = "Zyklus Typ: "
            strEsitoCiclo = "Ergebnis: "
            strSeriale = "Seriennummer: "
            strData = "Datum"
            strOra = "Jetz"
            strAllarme = "Ergebnis"
            strFaseCiclo = "Phasenzyklus"
            strTimeleft = "Rest zeit"
            strVrete = "V Netz"
            strMessage = "Objekt kann nicht ausgewählt werden"
            strBtn = "Zurück"
            strAttenzione = "ACHTUNG"
            strError = "Kann diese Datei nicht öffnen"
            strSign = "Genehmigt durch:"
            strNotValidated = "ZYKLUS NICHT GÜLTIG"
            strSignErr = "Signatur nicht valid"


        End If

        If cmbLingua.SelectedIndex = 3 Then           'FR
            strLanguage = "FR"

            MenuItem_File_Apri.Text = "Ouvrir ficher log"
            MenuItem_File_Esci.Text = "Quitter"
            MenuItem_Seleziona_Folder.Text = "Sélectionner"
            MenuOpzioni.Text = "Option"
            lblLanguage.Text = "Langue: "
            MenuOpzioni_Modo_Utente.Text = "Créer un Report"
            menu_CreaPDF1.Text = "Créer LOG PDF"
            menu_CreaPDF2.Text = "Créer PDF du dossier"

            strNomefile = "Nom de fichier: "
            strNomeFW = "Firmware:"
            strFWRelease = "Relâche:"

            ' Only the French branch sets these entity forms; elaboraDati uses them in place of
            ' strSeriale, strTotCicli and strFWRelease when index 3 is selected.
            strFWReleaseHtml = "Rel&acircche Firmware: "
            strSerialeHtml = "Num&eacutero de s&eacuterie: "
            strTotCicliHtml = "Num&eacutero de cycle: "

            strTotCicli = "Numéro cycle: "
            strTipoCiclo = "Type de cycle: "
            strEsitoCiclo = "Résultat: "
            strSeriale = "Numéro de série:"
            strData = "Date"
            strOra = "Heure"
            strAllarme = "Alarme"
            strFaseCiclo = "Cycle phase"
            strTimeleft = "Temps restant"
            strVrete = "Réseau V"
            strMessage = "Objet ne peut pas être sélectionné"
            strBtn = "Arrière"
            strAttenzione = "ATTENTION"
            strError = "Ne peut pas ouvrir ce fichier"
            strSign = "Approuvé par:"
            strNotValidated = "CYCLE PAS VALABLE"
            strSignErr = "SIGNATURE INVALIDE"

        End If

        If cmbLingua.SelectedIndex = 4 Then             'SP
            strLanguage = "ES"

            MenuItem_File_Apri.Text = "Abre"
            MenuItem_File_Esci.Text = "Salir"
            MenuItem_Seleziona_Folder.Text = "Selecciona"
            MenuOpzioni.Text = "Opciones"
            lblLanguage.Text = "Idioma: "
            MenuOpzioni_Modo_Utente.Text = "Crea report"
            menu_CreaPDF1.Text = "Crea PDF de Log"
            menu_CreaPDF2.Text = "Crea PDF del archivo"

            strNomefile = "Nombre archivo: "
            strNomeFW = "Firmware:"
            strFWRelease = "Release:"
            strTotCicli = "Numero de ciclo: "
            strTipoCiclo = "Tipo de ciclo: "
            strEsitoCiclo = "Resultado: "
            strSeriale = "Numero de serie: "
            strData = "Fecha"
            strOra = "Hora"
            strAllarme = "Alarma"
            strFaseCiclo = "Fase ciclo"
            strTimeleft = "Timeleft"
            strVrete = "Vred"
            strMessage = "Objeto no seleccionable"
            strBtn = "Atras"
            strAttenzione = "ATENCION"
            strError = "Error al abrir archivo"
            strSign = "Evaluado da parte de:"
            strNotValidated = "CICLO NO VALIDADO"
            strSignErr = "FIRMA NO VALIDA"

        End If

        ' Any error while refreshing, such as empty lists, is ignored and the view keeps the texts
        ' it had.
        Try

            ' Before the list is created the texts above are enough, as there is nothing on screen
            ' to relabel.
            If ListView1.Created Then

                ' Fewer than seven columns means the folder view (six) or an empty list, which is
                ' rebuilt by rescanning strPath so the new headings apply.
                If ListView1.Columns.Count < 7 Then

                    If strPath <> "" Then
                        Carica_headers(strPath, True)
                    End If

                Else

                    ' In the single-file view only these four headings are localized; STATUS, T1,
                    ' T2 and P1 are fixed text.
                    ListView1.Columns.Item(1).Text = UCase(strData)
                    ListView1.Columns.Item(2).Text = UCase(strTimeleft)
                    ListView1.Columns.Item(6).Text = UCase(strVrete)
                    ListView1.Columns.Item(7).Text = UCase(strAllarme)


                    ' Row SL.Count - 1 is the last data row added by nuova_riga, and its last
                    ' subitem is the alarm text, refreshed from GetAllarme after the language
                    ' change.
                    ListView1.Items((SL.Count - 1)).SubItems(ListView1.Items(SL.Count - 1).SubItems.Count - 1).Text = myFaseCiclo.GetAllarme(SL.Items(SL.Count - 1).Allarme)


                    ' When a signature row was added it is the last row, and its column 1 holds
                    ' the validation text.
                    If SIGND.Count <> 0 Then ListView1.Items(ListView1.Items.Count - 1).SubItems.Item(1).Text = ValidationToPrint

                    If HL.Count > 0 Then
                        lblCiclo.Text = myFaseCiclo.NomeCiclo(HL, 0)
                    End If


                End If
            End If

            Btn_Indietro.Text = strBtn
            ' With the back button shown, the folder is rescanned without printing and the open
            ' file is reloaded after it, because Carica_headers clears HL, SL and SIGND, which the
            ' single-file view uses.
            If Btn_Indietro.Visible = True Then
                Carica_headers(strPath, False)
                carica_dati(strFilename)
            End If

        Catch ex As Exception

        End Try

    End Sub
    Private Sub menu_CreaPDF2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles menu_CreaPDF2.Click
        MakePDF(True)
    End Sub

    Private Sub cmbLingua_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLingua.SelectionChangeCommitted


        ' OpenOrCreate does not truncate, but the four bytes of the Integer index always overwrite
        ' the start of the file, where Form1_Load reads byte 0; index 2 is written as 02 00 00 00.
        Dim fsconfigwt As New FileStream(My.Application.Info.DirectoryPath & "\" & CONFIG_NAME, FileMode.OpenOrCreate, FileAccess.Write)
        Dim binwritertool As New BinaryWriter(fsconfigwt)


        'la sintassi seguente scriverà in modo continuo sul file e poi incrementerà la posizione del cursore
        binwritertool.Write(cmbLingua.SelectedIndex)

        binwritertool.Close()
        fsconfigwt.Close()
        ' Runs after the save so the labels and the current view follow the new index.
        LanguageLoad()
    End Sub


End Class
