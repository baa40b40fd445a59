Imports log_viewer

''' <summary>
''' The conversions and names that the list, the report and the PDFs are built from.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub DatesAroundALeapDay()
        Dim f As New Form1
        ' Values either side of a leap day and a year end test the day and month arithmetic.
        Assert.Equal("29/02/2024 12:34:56", f.ConvertBinaryDataToString(1709210096))
        Assert.Equal("31/12/2024 23:59:59", f.ConvertBinaryDataToString(1735689599))
        Assert.Equal("01/03/2025 00:00:00", f.ConvertBinaryDataToString(1740787200))
    End Sub

    <Fact>
    Public Sub TimeleftInHundredthsShowsMinutesAndSeconds()
        ' ConvertiTimeleft takes an index into the shared SL list, so the list is reset and filled
        ' first. 12345 hundredths is 123 seconds, shown as 00:02:03.
        SL.Clear()
        SL.Add(New StdlinData With {.TimeLeft = 12345})
        Assert.Equal("00:02:03", New Form1().ConvertiTimeleft(0))
    End Sub

    <Fact>
    Public Sub PhaseNames()
        Dim fase As New FaseCiclo
        Assert.Equal("VACUUM 3", fase.GetNome(20, 3))
        Assert.Equal("STERILIZATION", fase.GetNome(40, 0))
        ' A step and substep with no known phase give "errore".
        Assert.Equal("errore", fase.GetNome(45, 1))
    End Sub

    <Fact>
    Public Sub AlarmTextsPerLanguage()
        Dim fase As New FaseCiclo
        ' GetAllarme reads the language from this global on each call.
        strLanguage = "IT"
        Assert.Equal("A012", fase.GetAllarme(1012))
        Assert.Equal("Fine Ciclo OK", fase.GetAllarme(1))
        Assert.Equal("", fase.GetAllarme(0))
        strLanguage = "DE"
        Assert.Equal("Stromausfall", fase.GetAllarme(-1))
    End Sub

    <Fact>
    Public Sub CycleNamesPerLanguage()
        Dim lista As New HeaderDataList
        lista.Add(New HeaderData With {.CicloCorrente = 0})
        lista.Add(New HeaderData With {.CicloCorrente = 6})
        strLanguage = "IT"
        Assert.Equal("CICLO 134°C", New FaseCiclo().NomeCiclo(lista))
        ' Without an index the call names entry 0's cycle. Index 1 picks the type-6 entry, which
        ' has no name.
        Assert.Equal("Unknown", New FaseCiclo().NomeCiclo(lista, 1))
        strLanguage = "DE"
        Assert.Equal("ZYKLUS 134°C", New FaseCiclo().NomeCiclo(lista))
    End Sub

End Class
