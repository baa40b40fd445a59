''' <summary>
''' Data shared by the forms and the classes: the language code chosen in Form1, the lists a log
''' or a folder is read into, and the file of the last HTML report.
''' </summary>
Public Module Globals
    ' "IT", "EN", "DE", "FR" or "ES", set by Form1.LanguageLoad.
    Public strLanguage As String = ""
    ' The open log: its headers, samples and signatures.
    Public HL As New HeaderDataList
    Public SL As New StdlinDataList
    Public SIGND As New SignedDataList
    ' One header per log of the selected folder.
    Public BrowsingHL As New HeaderDataList
    ' The .htm file written by the report and shown by fr_browser.
    Public Path As String = ""
End Module
