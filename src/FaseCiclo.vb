''' <summary>
''' Turns numeric codes into display text: phase codes become phase names, alarm codes become alarm
''' labels or localized messages, and a header item's cycle code becomes a localized cycle name. The
''' constructor fills a pair of parallel arrays that GetNome scans, so an instance must be
''' constructed before phase names can be looked up. GetAllarme, NomeCiclohtml and NomeCiclo use no
''' instance state and pick their text by the language code in strLanguage. NomeCiclohtml and
''' NomeCiclo hold the same cycle table, differing in how the degree sign is written and in a few
''' labels.
''' </summary>
Public Class FaseCiclo
    ''' <summary>
    ''' Parallel tables: nomi(k) is the name for phase code indici(k). Each array has 11 slots
    ''' (indices 0 to 10), but only the first tot are filled and searched, so five more phases fit
    ''' before the arrays must be enlarged.
    ''' </summary>
    Dim nomi(10) As String, indici(10), tot As Integer
    ''' <summary>
    ''' Phase codes run in steps of ten from 10 (START) to 60 (HOLDING). A new phase goes in slot
    ''' tot, and tot must then be raised by one or GetNome will never reach it.
    ''' </summary>
    Sub New()
        nomi(0) = "START" : indici(0) = 10
        nomi(1) = "VACUUM" : indici(1) = 20
        nomi(2) = "HEATING" : indici(2) = 30
        nomi(3) = "STERILIZATION" : indici(3) = 40
        nomi(4) = "DRYING" : indici(4) = 50
        nomi(5) = "HOLDING" : indici(5) = 60
        tot = 6
    End Sub


    ''' <summary>
    ''' Scans the first tot entries of indici for v1 and returns the matching name, with v2 appended
    ''' after a space when it is positive. For example, GetNome(30, 2) gives "HEATING 2",
    ''' GetNome(30, 0) gives "HEATING", and GetNome(35, 2) gives "errore" because no phase has code
    ''' 35.
    ''' </summary>
    Function GetNome(ByVal v1 As Integer, ByVal v2 As Integer) As String
        ' i starts at 0 because Visual Basic initializes local Integers to zero.
        Dim i As Integer
        Dim trovato As Boolean = False
        Dim result As String = ""
        ' Stops at the first match, so if two slots shared a code the earlier one would win; And
        ' evaluates both sides, which is harmless here because neither side has effects.
        Do While i < tot And Not trovato
            If indici(i) = v1 Then
                trovato = True
                result = nomi(i)
            End If
            i += 1
        Loop
        If Not trovato Then
            Return "errore"
        Else
            ' The & operator turns the integer into text; zero and negative values leave the bare
            ' phase name.
            If v2 > 0 Then result = result & " " & v2
            Return result
        End If
    End Function

    ''' <summary>
    ''' Builds the alarm text for a code: above 1 it is an alarm label, while 1 and -1 give
    ''' localized messages for a good cycle end and a power failure. Any other value, or a language
    ''' other than IT, EN, DE, FR or ES, yields an empty string.
    ''' </summary>
    Function GetAllarme(ByVal indice As Long) As String
        Dim result As String = ""

        If indice > 1 Then
            ' The code is offset by 1000 and padded to at least three digits: 1005 gives "A005",
            ' 1123 gives "A123", and 2500 gives "A1500" because the format pads but never
            ' truncates.
            result = "A" & Format(indice - 1000, "000")
        Else
            If indice = 1 Then
                ' EN and FR share the same text here.
                Select Case strLanguage

                    Case "IT"
                        result = "Fine Ciclo OK"

                    Case "EN"
                        result = "Cycle OK"

                    Case "DE"
                        result = "Zyklus OK"

                    Case "FR"
                        result = "Cycle OK"

                    Case "ES"
                        result = "Ciclo OK"

                End Select
            Else
                If indice = -1 Then
                    Select Case strLanguage

                        Case "IT"
                            result = "Interruzione alimentazione"

                        Case "EN"
                            result = "Power failure"

                        Case "DE"
                            result = "Stromausfall"

                        Case "FR"
                            result = "Panne de courant"

                        Case "ES"
                            result = "Interrupcion de energia"

                    End Select
                End If
            End If
        End If

        Return result
    End Function


    ''' <summary>
    ''' Returns the cycle name for header item i (the first item by default), with the degree sign
    ''' written as the HTML entity &amp;deg. Every If is tested in turn, but the codes are distinct,
    ''' so at most one assignment applies; code 6, codes outside 0 to 9 and unlisted languages keep
    ''' "Unknown".
    ''' </summary>
    Function NomeCiclohtml(ByVal ListofHeader As HeaderDataList, Optional ByVal i As Integer = 0) As String
        Dim strCiclo As String = "Unknown"
        If strLanguage = "IT" Then
            ' Each comparison reads Items(i) afresh, so i must be a valid index into
            ' ListofHeader.Items.
            If ListofHeader.Items(i).CicloCorrente = 0 Then strCiclo = "CICLO 134&degC"
            If ListofHeader.Items(i).CicloCorrente = 1 Then strCiclo = "CICLO 121&degC"
            If ListofHeader.Items(i).CicloCorrente = 2 Then strCiclo = "CICLO 134&degC FLASH"
            If ListofHeader.Items(i).CicloCorrente = 3 Then strCiclo = "CICLO PRION"
            If ListofHeader.Items(i).CicloCorrente = 4 Then strCiclo = "CICLO HELIX - B&D TEST"
            If ListofHeader.Items(i).CicloCorrente = 5 Then strCiclo = "VACUUM TEST"
            If ListofHeader.Items(i).CicloCorrente = 7 Then strCiclo = "CICLO 134&degC SAFETY"
            If ListofHeader.Items(i).CicloCorrente = 8 Then strCiclo = "CICLO 134&degC FAST"
            If ListofHeader.Items(i).CicloCorrente = 9 Then strCiclo = "CICLO PRION FAST"
        End If

        ' English labels serve both EN and FR; FR has no labels of its own in either cycle-name
        ' function.
        If strLanguage = "EN" Or strLanguage = "FR" Then
            If ListofHeader.Items(i).CicloCorrente = 0 Then strCiclo = "CYCLE 134&degC"
            If ListofHeader.Items(i).CicloCorrente = 1 Then strCiclo = "CYCLE 121&degC"
            If ListofHeader.Items(i).CicloCorrente = 2 Then strCiclo = "CYCLE FLASH"
            If ListofHeader.Items(i).CicloCorrente = 3 Then strCiclo = "CYCLE PRION"
            If ListofHeader.Items(i).CicloCorrente = 4 Then strCiclo = "CYCLE HELIX - B&D TEST"
            If ListofHeader.Items(i).CicloCorrente = 5 Then strCiclo = "VACUUM TEST"
            If ListofHeader.Items(i).CicloCorrente = 7 Then strCiclo = "CYCLE 134&degC SAFETY"
            If ListofHeader.Items(i).CicloCorrente = 8 Then strCiclo = "CYCLE 134&degC FAST"
            If ListofHeader.Items(i).CicloCorrente = 9 Then strCiclo = "CYCLE PRION FAST"
        End If

        If strLanguage = "DE" Then
            If ListofHeader.Items(i).CicloCorrente = 0 Then strCiclo = "ZYKLUS 134&degC"
            If ListofHeader.Items(i).CicloCorrente = 1 Then strCiclo = "ZYKLUS 121&degC"
            If ListofHeader.Items(i).CicloCorrente = 2 Then strCiclo = "ZYKLUS FLASH"
            If ListofHeader.Items(i).CicloCorrente = 3 Then strCiclo = "ZYKLUS PRION"
            If ListofHeader.Items(i).CicloCorrente = 4 Then strCiclo = "ZYKLUS HELIX - B&D TEST"
            If ListofHeader.Items(i).CicloCorrente = 5 Then strCiclo = "VACUUM TEST"
            If ListofHeader.Items(i).CicloCorrente = 7 Then strCiclo = "ZYKLUS 134&degC SAFETY"
            If ListofHeader.Items(i).CicloCorrente = 8 Then strCiclo = "ZYKLUS 134&degC FAST"
            If ListofHeader.Items(i).CicloCorrente = 9 Then strCiclo = "ZYKLUS PRION FAST"
        End If

        If strLanguage = "ES" Then
            If ListofHeader.Items(i).CicloCorrente = 0 Then strCiclo = "CICLO 134&degC"
            If ListofHeader.Items(i).CicloCorrente = 1 Then strCiclo = "CICLO 121&degC"
            If ListofHeader.Items(i).CicloCorrente = 2 Then strCiclo = "CICLO FLASH"
            If ListofHeader.Items(i).CicloCorrente = 3 Then strCiclo = "CICLO PRION"
            If ListofHeader.Items(i).CicloCorrente = 4 Then strCiclo = "CICLO HELIX - B&D TEST"
            If ListofHeader.Items(i).CicloCorrente = 5 Then strCiclo = "VACUUM TEST"
            If ListofHeader.Items(i).CicloCorrente = 7 Then strCiclo = "CICLO 134&degC SAFETY"
            If ListofHeader.Items(i).CicloCorrente = 8 Then strCiclo = "CICLO 134&degC FAST"
            If ListofHeader.Items(i).CicloCorrente = 9 Then strCiclo = "CICLO PRION FAST"
        End If

        Return strCiclo
    End Function
    ''' <summary>
    ''' Same lookup as NomeCiclohtml but with a literal ° sign. Any label change must be made in
    ''' both functions, whose code 2 texts already differ, for example "CYCLE 134°C FLASH" here
    ''' against "CYCLE FLASH" there.
    ''' </summary>
    Function NomeCiclo(ByVal ListofHeader As HeaderDataList, Optional ByVal i As Integer = 0) As String
        Dim strCiclo As String = "Unknown"
        If strLanguage = "IT" Then
            If ListofHeader.Items(i).CicloCorrente = 0 Then strCiclo = "CICLO 134°C"
            If ListofHeader.Items(i).CicloCorrente = 1 Then strCiclo = "CICLO 121°C"
            ' Unlike the other Italian labels, this one has a space before °C.
            If ListofHeader.Items(i).CicloCorrente = 2 Then strCiclo = "CICLO 134 °C FLASH"
            If ListofHeader.Items(i).CicloCorrente = 3 Then strCiclo = "CICLO PRION"
            If ListofHeader.Items(i).CicloCorrente = 4 Then strCiclo = "CICLO HELIX - B&D TEST"
            If ListofHeader.Items(i).CicloCorrente = 5 Then strCiclo = "VACUUM TEST"
            If ListofHeader.Items(i).CicloCorrente = 7 Then strCiclo = "CICLO 134°C SAFETY"
            If ListofHeader.Items(i).CicloCorrente = 8 Then strCiclo = "CICLO 134°C FAST"
            If ListofHeader.Items(i).CicloCorrente = 9 Then strCiclo = "CICLO PRION FAST"
        End If

        If strLanguage = "EN" Or strLanguage = "FR" Then
            If ListofHeader.Items(i).CicloCorrente = 0 Then strCiclo = "CYCLE 134°C"
            If ListofHeader.Items(i).CicloCorrente = 1 Then strCiclo = "CYCLE 121°C"
            If ListofHeader.Items(i).CicloCorrente = 2 Then strCiclo = "CYCLE 134°C FLASH"
            If ListofHeader.Items(i).CicloCorrente = 3 Then strCiclo = "CYCLE PRION"
            If ListofHeader.Items(i).CicloCorrente = 4 Then strCiclo = "CYCLE HELIX - B&D TEST"
            If ListofHeader.Items(i).CicloCorrente = 5 Then strCiclo = "VACUUM TEST"
            If ListofHeader.Items(i).CicloCorrente = 7 Then strCiclo = "CYCLE 134°C SAFETY"
            If ListofHeader.Items(i).CicloCorrente = 8 Then strCiclo = "CYCLE 134°C FAST"
            If ListofHeader.Items(i).CicloCorrente = 9 Then strCiclo = "CYCLE PRION FAST"
        End If

        If strLanguage = "DE" Then
            If ListofHeader.Items(i).CicloCorrente = 0 Then strCiclo = "ZYKLUS 134°C"
            If ListofHeader.Items(i).CicloCorrente = 1 Then strCiclo = "ZYKLUS 121°C"
            If ListofHeader.Items(i).CicloCorrente = 2 Then strCiclo = "ZYKLUS 134°C FLASH"
            If ListofHeader.Items(i).CicloCorrente = 3 Then strCiclo = "ZYKLUS PRION"
            If ListofHeader.Items(i).CicloCorrente = 4 Then strCiclo = "ZYKLUS HELIX - B&D TEST"
            If ListofHeader.Items(i).CicloCorrente = 5 Then strCiclo = "VACUUM TEST"
            If ListofHeader.Items(i).CicloCorrente = 7 Then strCiclo = "ZYKLUS 134°C SAFETY"
            If ListofHeader.Items(i).CicloCorrente = 8 Then strCiclo = "ZYKLUS 134°C FAST"
            If ListofHeader.Items(i).CicloCorrente = 9 Then strCiclo = "ZYKLUS PRION FAST"
        End If

        If strLanguage = "ES" Then
            If ListofHeader.Items(i).CicloCorrente = 0 Then strCiclo = "CICLO 134°C"
            If ListofHeader.Items(i).CicloCorrente = 1 Then strCiclo = "CICLO 121°C"
            If ListofHeader.Items(i).CicloCorrente = 2 Then strCiclo = "CICLO 134°C FLASH"
            If ListofHeader.Items(i).CicloCorrente = 3 Then strCiclo = "CICLO PRION"
            If ListofHeader.Items(i).CicloCorrente = 4 Then strCiclo = "CICLO HELIX - B&D TEST"
            If ListofHeader.Items(i).CicloCorrente = 5 Then strCiclo = "VACUUM TEST"
            If ListofHeader.Items(i).CicloCorrente = 7 Then strCiclo = "CICLO 134°C SAFETY"
            If ListofHeader.Items(i).CicloCorrente = 8 Then strCiclo = "CICLO 134°C FAST"
            If ListofHeader.Items(i).CicloCorrente = 9 Then strCiclo = "CICLO PRION FAST"
        End If

        Return strCiclo
    End Function

End Class
