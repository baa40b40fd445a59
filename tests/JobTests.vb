Imports System.Reflection
Imports System.Text.RegularExpressions
Imports log_viewer

' The jobs share the program's globals (HL, SL, SIGND, strLanguage), so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each job of the main window, driven as a user would from the point after the file and folder
''' dialogs, on a copy of the example logs.
''' </summary>
Public Class JobTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh temporary folder named with a new GUID holds each test's copies of the logs, so the
    ''' reports and PDFs a test writes under it are removed with it in Dispose.
    ''' </summary>
    Private ReadOnly folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "logviewer-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The main window under test: created and shown in the constructor, and disposed together with
    ''' every other open form in Dispose.
    ''' </summary>
    Private ReadOnly f As Form1

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets its own folder of copies and
    ''' its own Form1.
    ''' </summary>
    Public Sub New()
        Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binaries' directory until an ancestor holds an example folder, so
        ' the tests need one somewhere above the build output.
        Do Until IO.Directory.Exists(IO.Path.Combine(dir, "example"))
            dir = IO.Path.GetDirectoryName(dir)
        Loop
        IO.Directory.CreateDirectory(folder)
        ' Only *.log files are copied, so a file a test adds, such as broken.log, lands in the
        ' copy and never in the example folder.
        For Each log As String In IO.Directory.GetFiles(IO.Path.Combine(dir, "example"), "*.log")
            IO.File.Copy(log, IO.Path.Combine(folder, IO.Path.GetFileName(log)))
        Next
        ' Every test starts as a first run, in English.
        IO.File.Delete(IO.Path.Combine(Global.log_viewer.My.MyProject.Application.Info.DirectoryPath, "config.dat"))
        ' Show raises the form's Load event, so the form's start-up code has run before a test
        ' drives it.
        f = New Form1
        f.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' OpenForms is copied with ToList first because disposing a form removes it from that
        ' collection during the loop. Forms a test opened itself, such as the second Form1 in the
        ' Italian test, are disposed here too.
        For Each form As Form In Application.OpenForms.Cast(Of Form).ToList()
            form.Dispose()
        Next
        ' Deleted recursively, so the Report subfolder written by the PDF tests goes with it.
        IO.Directory.Delete(folder, True)
    End Sub

    ''' <summary>File > Select, after its dialog.</summary>
    Private Sub SelectFolder()
        f.Carica_headers(folder, True)
        f.strPath = folder
    End Sub

    ''' <summary>The cells of the folder list's row for one log.</summary>
    Private Function FolderRow(ByVal logName As String) As String()
        ' Rows are matched on their second cell, the file name. Single fails the test when no row,
        ' or more than one row, carries that name.
        Dim item As ListViewItem = f.ListView1.Items.Cast(Of ListViewItem).Single(Function(r) r.SubItems(1).Text = logName)
        ' Skip(1) drops the first cell, so the array starts at the file name, followed by serial
        ' number, cycle count, cycle name and outcome.
        Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Skip(1).Select(Function(c) c.Text).ToArray()
    End Function

    Private Sub ClickRow(ByVal logName As String)
        f.ListView1.Items.Cast(Of ListViewItem).Single(Function(r) r.SubItems(1).Text = logName).Selected = True
        ' A click with no selection would end in the handler's message box.
        Assert.Equal(1, f.ListView1.SelectedItems.Count)
        ' OnClick is protected, so Raise reaches it by reflection and runs the list's click
        ' handler as a mouse click would.
        Raise(f.ListView1, "OnClick")
    End Sub

    Private Shared Sub Raise(ByVal control As Control, ByVal handler As String)
        ' Looks the method up on the control's runtime type with Instance and NonPublic, then
        ' invokes it with empty EventArgs. A misspelt name makes GetMethod return Nothing and the
        ' call throw.
        control.GetType().GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {EventArgs.Empty})
    End Sub

    Private Shared Function PdfText(ByVal pdf As String) As String
        ' -layout keeps each PDF table row on one line, and "-" sends the text to standard output.
        ' The pdftotext command must be on the PATH.
        Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The output is read to the end before WaitForExit, because waiting first could block once
        ' the redirected pipe fills.
        Dim text As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return text
    End Function

    <Fact>
    Public Sub OpenLogReadsEveryRecord()
        Dim log As String = IO.Path.Combine(folder, "cycle_134_ok.log")
        ' Another program may hold the log open for reading, as it would a read-only file.
        Using held As New IO.FileStream(log, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            ' The held handle grants only read sharing, so this call fails if carica_dati opens
            ' the log asking for write access.
            f.carica_dati(log)
        End Using

        ' carica_dati leaves its results in the shared lists HL, SL and SIGND, which is where they
        ' are checked.
        Assert.Equal({1, 98, 1}, {HL.Count, SL.Count, SIGND.Count})
        ' The header left Data at 0, so it takes the first sample's.
        Assert.Equal("12/03/2026 09:15:00", f.ConvertBinaryDataToString(HL.Items(0).Data))
        Assert.Equal("QA20260001", HL.Items(0).AC_SerialNumber)
        ' Item 97 is the last of the 98 samples. Alarm value 1 is the code that GetAllarme turns
        ' into the cycle-OK text.
        Assert.Equal(1, SL.Items(97).Allarme)
        Assert.Equal("M.ROSSI", SIGND.Items(0).strSigner)
    End Sub

    <Fact>
    Public Sub SelectFolderListsEachLog()
        ' A log cut short inside its header is left out.
        IO.File.WriteAllBytes(IO.Path.Combine(folder, "broken.log"), Text.Encoding.ASCII.GetBytes("HEADER0123456789"))
        SelectFolder()

        ' Three rows, one per example log checked below, and none for broken.log.
        Assert.Equal(3, f.ListView1.Items.Count)
        ' The last cell is the outcome from GetAllarme: the OK text for this log, and an alarm
        ' code for the next.
        Assert.Equal({"cycle_134_ok.log", "QA20260001", "1532", "CYCLE 134°C", "Cycle OK"}, FolderRow("cycle_134_ok.log"))
        Assert.Equal({"cycle_121_alarm.log", "QB20250417", "877", "CYCLE 121°C", "A012"}, FolderRow("cycle_121_alarm.log"))
        Assert.Equal({"vacuum_test.log", "QA20260001", "1540", "VACUUM TEST", "Cycle OK"}, FolderRow("vacuum_test.log"))
    End Sub

    <Fact>
    Public Sub ClickOnAFolderRowShowsThatLogAndBackReturns()
        SelectFolder()
        ClickRow("cycle_134_ok.log")

        Dim rows As ListViewItem() = f.ListView1.Items.Cast(Of ListViewItem).ToArray()
        Dim cells = Function(r As ListViewItem) r.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(c) c.Text).ToArray()
        ' The click reuses the same ListView for the log: 98 sample rows plus one signature row.
        Assert.Equal(99, rows.Length)
        Assert.Equal({"START", "12/03/2026 09:15:00", "00:16:20", "40.00", "39.65", "0.000", "230.0", ""}, cells(rows(0)))
        Assert.Equal({"VACUUM 1", "12/03/2026 09:16:10", "00:15:10", "40.00", "39.65", "-0.880", "230.0", ""}, cells(rows(7)))
        Assert.Equal("Cycle OK", cells(rows(97))(7))
        ' The signature row leaves the first cell blank, puts the label in the second cell and the
        ' signer in the last.
        Assert.Equal({" ", "Evaluated by:", "", "", "", "", "", "M.ROSSI"}, cells(rows(98)))
        Assert.Equal("CYCLE 134°C", f.lblCiclo.Text)
        Assert.True(f.Btn_Indietro.Visible)
        ' A click on a sample row reads its date as a file name: that fails and leaves the log shown.
        Assert.ThrowsAny(Of IO.IOException)(Sub() f.carica_dati(IO.Path.Combine(folder, cells(rows(7))(1))))
        Assert.Equal({1, 98, 1}, {HL.Count, SL.Count, SIGND.Count})

        ' Back restores the three-row folder list with its outcomes and hides itself again.
        f.Btn_Indietro.PerformClick()
        Assert.Equal(3, f.ListView1.Items.Count)
        Assert.Equal("A012", FolderRow("cycle_121_alarm.log")(4))
        Assert.False(f.Btn_Indietro.Visible)
    End Sub

    <Fact>
    Public Sub ItalianTurnsMenusColumnsAndOutcomesAndIsRemembered()
        SelectFolder()
        ' Index 1 is the Italian entry, as the reopened form's ITALIANO shows. Setting
        ' SelectedIndex in code does not raise SelectionChangeCommitted, so that handler is raised
        ' by hand.
        f.cmbLingua.SelectedIndex = 1
        Raise(f.cmbLingua, "OnSelectionChangeCommitted")

        Assert.Equal({"Apri", "Seleziona", "Opzioni", "Crea PDF della cartella"}, {f.MenuItem_File_Apri.Text, f.MenuItem_Seleziona_Folder.Text, f.MenuOpzioni.Text, f.menu_CreaPDF2.Text})
        Assert.Equal("NOME FILE: ", f.ListView1.Columns(1).Text)
        Assert.Equal("ESITO: ", f.ListView1.Columns(5).Text)
        ' Outcome cells already listed change language too, not only menus and column headers.
        Assert.Equal("Fine Ciclo OK", FolderRow("cycle_134_ok.log")(4))

        ' The constructor deleted config.dat, so this second form starting in Italian shows the
        ' choice was stored and read back.
        Dim riaperto As New Form1
        riaperto.Show()
        Assert.Equal("ITALIANO", riaperto.cmbLingua.Text)
        Assert.Equal("Apri", riaperto.MenuItem_File_Apri.Text)
    End Sub

    <Fact>
    Public Sub MakeReportWritesThePickedRowsAndTheSignature()
        ' File > Open, after its dialog.
        Dim log As String = IO.Path.Combine(folder, "cycle_134_ok.log")
        f.carica_dati(log)
        f.strFilename = log
        ' User mode writes the HTML report, named after strFilename with .htm, and leaves its file
        ' in Globals.Path.
        f.MenuOpzioni_Modo_Utente.PerformClick()

        Assert.Equal("cycle_134_ok.htm", IO.Path.GetFileName(Path))
        Dim html As String = IO.File.ReadAllText(Path)
        IO.File.Delete(Path)
        Assert.Contains("<h1>QUADETOR</h1>", html)
        Assert.Contains("Serial Number: QA20260001", html)
        ' The lazy .*? lets each match run to the two centred cells that close a row. Group 1 is
        ' the phase name and group 2 the outcome.
        Dim righe = Regex.Matches(html, "<tr><td.*?<td align = center>([^<]*)</td><td align = center>([^<]*)</td></tr>").Cast(Of Match)().ToArray()
        ' Only 17 of the 98 samples reach the report, in this order.
        Assert.Equal({"START", "VACUUM 1", "HEATING 1", "VACUUM 2", "HEATING 2", "VACUUM 3", "HEATING 3",
                      "STERILIZATION", "STERILIZATION", "STERILIZATION", "STERILIZATION", "STERILIZATION",
                      "DRYING", "DRYING", "DRYING", "DRYING", "DRYING"}, righe.Select(Function(m) m.Groups(1).Value).ToArray())
        Assert.Equal("Cycle OK", righe.Last().Groups(2).Value)
        Assert.Contains("<h2>Evaluated by: M.ROSSI</h2>", html)
    End Sub

    <Fact>
    Public Sub MakeLogPdfWritesTheShownLog()
        SelectFolder()
        ClickRow("cycle_121_alarm.log")
        ' The PDF is of the log shown after the row click, written to a Report subfolder and named
        ' serial-cycles.
        f.menu_CreaPDF1.PerformClick()

        Dim text As String = PdfText(IO.Path.Combine(folder, "Report", "QB20250417-877.pdf"))
        Assert.Contains("RALRELIA", text)
        Assert.Contains("Serial Number: QB20250417", text)
        Assert.Contains("Total Cycle: 877", text)
        ' Matches is used rather than Contains because -layout pads columns with varying runs of
        ' spaces, matched here by " +".
        Assert.Matches("13/03/2026 14:42:40 +00:00:10 +98.00 +97.65 +0.700 +230.00 +HEATING 1 +A012", text)
        Assert.Contains("INVALID SIGNATURE", text)
    End Sub

    <Fact>
    Public Sub MakeFolderPdfWritesOnePerLog()
        SelectFolder()
        ' One PDF per listed log, all in the same Report folder, each named from its header's
        ' serial number and cycle count.
        f.menu_CreaPDF2.PerformClick()

        ' OrderBy makes the comparison independent of the order GetFiles returns.
        Assert.Equal({"QA20260001-1532.pdf", "QA20260001-1540.pdf", "QB20250417-877.pdf"},
                     IO.Directory.GetFiles(IO.Path.Combine(folder, "Report")).Select(Function(p) IO.Path.GetFileName(p)).OrderBy(Function(n) n).ToArray())
        Assert.Contains("NOT VALIDATED CYCLE", PdfText(IO.Path.Combine(folder, "Report", "QA20260001-1540.pdf")))
    End Sub

End Class
