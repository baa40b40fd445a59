''' <summary>
''' Keeps a growable list of StdlinData samples and builds pressure and temperature summaries from
''' them, shown in message boxes. Add grows Items by one slot and stores a copy, and num counts the
''' filled slots, so every method reads only Items(0) to Items(num - 1). The summary methods scan
''' those samples and pass each reading to GetMinMax, which widens the Min and Max records of a
''' StdlinDataAnalogLimit. The pressure methods split the samples into phases keyed by UB_CycleStep
''' + UB_CycleSubStep, and ConvertiInNome turns each key into a label. The other list classes repeat
''' the same add, clear and count pattern for their own record types.
''' </summary>
Public Class StdlinDataList

    ''' <summary>
    ''' Set by GetLimit from strLanguage. If the language code matches none of the five cases, it
    ''' keeps its previous text, which starts empty.
    ''' </summary>
    Private strFineciclo As String = ""

    ''' <summary>
    ''' There is always at least one slot, even when the list is empty. An empty list holds one slot
    ''' set to Nothing, and only indexes below num hold samples.
    ''' </summary>
    Public Items(0) As StdlinData
    Private num As Integer = 0

    Sub New()
        num = 0
    End Sub
    Public Sub Add(ByRef d As StdlinData)
        ' Raising the upper bound to num gives the new sample index num. The first Add therefore
        ' fills the slot that already exists, and every later Add copies the whole array to grow
        ' it by one.
        ReDim Preserve Items(num)
        Items(num) = New StdlinData
        d.CloneTo(Items(num))
        num += 1
    End Sub
    ''' <summary>
    ''' Drops every stored sample and leaves a single empty slot, the same state as a new list.
    ''' </summary>
    Public Sub Clear()
        num = 0
        ReDim Items(num)
    End Sub
    Public Function Count() As Integer
        Return num
    End Function

    ''' <summary>
    ''' Uses the same phase split as GetPressureValue but reports one figure for each of phases 1 to
    ''' 5: the minimum for odd phases and the maximum for even ones. Phase 0 is not shown. The P1
    ''' limits it returns hold only the last phase, because they are reset at each phase change.
    ''' </summary>
    Public Function GetPressureValue2() As StdlinDataAnalogLimit

        Dim limits As New StdlinDataAnalogLimit
        ' Each array has Math.Max(9, num) + 1 slots, so indexes 0 to 9, which the message reads,
        ' always exist. For example, num = 4 gives 10 slots. There can be no more phases than
        ' samples, so num + 1 slots always fit. Phases that never occur stay 0.
        Dim pUscita(Math.Max(9, num)) As Integer
        Dim stato(Math.Max(9, num)) As Integer
        Dim pMin(Math.Max(9, num)) As Integer
        Dim pMax(Math.Max(9, num)) As Integer
        Dim j As Integer
        Dim preStato As Integer
        Dim prePress As Integer
        Dim preminPress As Integer
        Dim premaxPress As Integer


        ' These seeds replace the constructor's P1 values, so any reading between -1000 and 5000
        ' becomes both the minimum and the maximum the first time it is compared.
        limits.Min.P1 = 5000
        limits.Max.P1 = -1000
        Dim nFase As Integer = 0
        For j = 0 To num - 1
            ' A phase is identified by the sum UB_CycleStep + UB_CycleSubStep. When it changes,
            ' the phase just left is stored from the previous sample: its last pressure, its key
            ' and its running min and max. The running min and max are then reset. There is a slot
            ' for every sample, and at least ten.
            If j <> 0 And (Items(j).UB_CycleStep + Items(j).UB_CycleSubStep <> preStato) Then
                ' The stored values come from the pre* copies, which were taken before the current
                ' sample was compared, so the current sample counts toward the new phase. For
                ' example, keys 10, 10, 20 with P1 100, 300, 200: at j = 2, phase 0 is stored with
                ' an exit pressure of 300, a minimum of 100 and a maximum of 300.
                pUscita(nFase) = prePress
                stato(nFase) = preStato
                pMin(nFase) = preminPress
                pMax(nFase) = premaxPress
                limits.Min.P1 = 5000
                limits.Max.P1 = -1000
                nFase += 1
            End If

            GetMinMax(Items(j).P1, limits.Min.P1, limits.Max.P1)
            ' No later phase change will store the final phase, so the last sample stores it here.
            ' Continuing the example, phase 1 gets 200 for its exit pressure, minimum and maximum.
            If (j = num - 1) Then
                pUscita(nFase) = Items(j).P1
                stato(nFase) = Items(j).UB_CycleStep + Items(j).UB_CycleSubStep
                pMin(nFase) = limits.Min.P1
                pMax(nFase) = limits.Max.P1
            End If

            preStato = Items(j).UB_CycleStep + Items(j).UB_CycleSubStep
            prePress = Items(j).P1
            preminPress = limits.Min.P1
            premaxPress = limits.Max.P1
        Next


        ' Pressures are divided by 1000 and shown with three decimals, so 1234 appears as 1.234.
        ' An unfilled phase shows 0.000, and its key 0 is labelled SCONOSCIUTA.
        MsgBox("PRESSIONE " & ConvertiInNome(stato(1)) & ": " & (pMin(1) / 1000).ToString("##0.000") & vbLf & vbLf & _
               "PRESSIONE " & ConvertiInNome(stato(2)) & ": " & (pMax(2) / 1000).ToString("##0.000") & vbLf & vbLf & _
               "PRESSIONE " & ConvertiInNome(stato(3)) & ": " & (pMin(3) / 1000).ToString("##0.000") & vbLf & vbLf & _
               "PRESSIONE " & ConvertiInNome(stato(4)) & ": " & (pMax(4) / 1000).ToString("##0.000") & vbLf & vbLf & _
               "PRESSIONE " & ConvertiInNome(stato(5)) & ": " & (pMin(5) / 1000).ToString("##0.000") & vbLf & vbLf, _
               MsgBoxStyle.Information, "Valori pressione")
        GetPressureValue2 = limits

    End Function
    ''' <summary>
    ''' Shows the exit (last) pressure, minimum and maximum for phases 0 to 8 and returns nothing.
    ''' The phase loop must stay identical to the one in GetPressureValue2, or the two displays will
    ''' disagree.
    ''' </summary>
    Public Sub GetPressureValue()
        Dim limits As New StdlinDataAnalogLimit
        Dim pUscita(Math.Max(9, num)) As Integer
        Dim stato(Math.Max(9, num)) As Integer
        Dim pMin(Math.Max(9, num)) As Integer
        Dim pMax(Math.Max(9, num)) As Integer
        Dim j As Integer
        Dim preStato As Integer
        Dim prePress As Integer
        Dim preminPress As Integer
        Dim premaxPress As Integer


        limits.Min.P1 = 5000
        limits.Max.P1 = -1000
        Dim nFase As Integer = 0
        For j = 0 To num - 1
            If j <> 0 And (Items(j).UB_CycleStep + Items(j).UB_CycleSubStep <> preStato) Then
                pUscita(nFase) = prePress
                stato(nFase) = preStato
                pMin(nFase) = preminPress
                pMax(nFase) = premaxPress
                limits.Min.P1 = 5000
                limits.Max.P1 = -1000
                nFase += 1
            End If

            GetMinMax(Items(j).P1, limits.Min.P1, limits.Max.P1)
            If (j = num - 1) Then
                pUscita(nFase) = Items(j).P1
                stato(nFase) = Items(j).UB_CycleStep + Items(j).UB_CycleSubStep
                pMin(nFase) = limits.Min.P1
                pMax(nFase) = limits.Max.P1
            End If

            preStato = Items(j).UB_CycleStep + Items(j).UB_CycleSubStep
            prePress = Items(j).P1
            preminPress = limits.Min.P1
            premaxPress = limits.Max.P1
        Next


        MsgBox(ConvertiInNome(stato(0)) & vbLf & "Puscita: " & (pUscita(0) / 1000).ToString("##0.000") & "; Pmin: " & (pMin(0) / 1000).ToString("##0.000") & "; Pmax: " & (pMax(0) / 1000).ToString("##0.000") & vbLf & vbLf & _
               ConvertiInNome(stato(1)) & vbLf & "Puscita: " & (pUscita(1) / 1000).ToString("##0.000") & "; Pmin: " & (pMin(1) / 1000).ToString("##0.000") & "; Pmax: " & (pMax(1) / 1000).ToString("##0.000") & vbLf & vbLf & _
               ConvertiInNome(stato(2)) & vbLf & "Puscita: " & (pUscita(2) / 1000).ToString("##0.000") & "; Pmin: " & (pMin(2) / 1000).ToString("##0.000") & "; Pmax: " & (pMax(2) / 1000).ToString("##0.000") & vbLf & vbLf & _
               ConvertiInNome(stato(3)) & vbLf & "Puscita: " & (pUscita(3) / 1000).ToString("##0.000") & "; Pmin: " & (pMin(3) / 1000).ToString("##0.000") & "; Pmax: " & (pMax(3) / 1000).ToString("##0.000") & vbLf & vbLf & _
               ConvertiInNome(stato(4)) & vbLf & "Puscita: " & (pUscita(4) / 1000).ToString("##0.000") & "; Pmin: " & (pMin(4) / 1000).ToString("##0.000") & "; Pmax: " & (pMax(4) / 1000).ToString("##0.000") & vbLf & vbLf & _
               ConvertiInNome(stato(5)) & vbLf & "Puscita: " & (pUscita(5) / 1000).ToString("##0.000") & "; Pmin: " & (pMin(5) / 1000).ToString("##0.000") & "; Pmax: " & (pMax(5) / 1000).ToString("##0.000") & vbLf & vbLf & _
               ConvertiInNome(stato(6)) & vbLf & "Puscita: " & (pUscita(6) / 1000).ToString("##0.000") & "; Pmin: " & (pMin(6) / 1000).ToString("##0.000") & "; Pmax: " & (pMax(6) / 1000).ToString("##0.000") & vbLf & vbLf & _
               ConvertiInNome(stato(7)) & vbLf & "Puscita: " & (pUscita(7) / 1000).ToString("##0.000") & "; Pmin: " & (pMin(7) / 1000).ToString("##0.000") & "; Pmax: " & (pMax(7) / 1000).ToString("##0.000") & vbLf & vbLf & _
               ConvertiInNome(stato(8)) & vbLf & "Puscita: " & (pUscita(8) / 1000).ToString("##0.000") & "; Pmin: " & (pMin(8) / 1000).ToString("##0.000") & "; Pmax: " & (pMax(8) / 1000).ToString("##0.000") & vbLf & vbLf, _
               MsgBoxStyle.Information, "Valori pressione")

    End Sub

    ''' <summary>
    ''' Maps a phase key, the sum of step and substep, to its label. Any key not listed, including 0
    ''' from unfilled phase slots, returns SCONOSCIUTA.
    ''' </summary>
    Public Function ConvertiInNome(ByVal c As Integer) As String

        Dim nome As String = "SCONOSCIUTA"

        Select Case c
            Case 10
                nome = "START"
            Case 20
                nome = "VUOTO"
            Case 21
                nome = "VUOTO1"
            Case 22
                nome = "VUOTO2"
            Case 23
                nome = "VUOTO3"
            Case 30
                nome = "RISCALDAMENTO"
            Case 31
                nome = "RISCALDAMENTO1"
            Case 32
                nome = "RISCALDAMENTO2"
            Case 33
                nome = "RISCALDAMENTO3"
            Case 40
                nome = "STERILIZZAZIONE"
            Case 50
                nome = "ASCIUGATURA"
            Case 60
                nome = "MANTENIMENTO"
            Case 61
                nome = "MANTENIMENTO1"
            Case 62
                nome = "MANTENIMENTO2"
        End Select

        Return nome

    End Function

    ''' <summary>
    ''' Only samples with UB_CycleStep equal to 40 count toward the limits. The limits start from
    ''' the constructor seeds, so with no such sample the display shows 327.67 for each minimum
    ''' temperature (32767 / 100) and 0.00 for each maximum.
    ''' </summary>
    Public Sub GetLimit()
        Dim limits As New StdlinDataAnalogLimit
        Dim i As Integer
        Dim strStato As String = ""
        For i = 0 To num - 1
            If Items(i).UB_CycleStep = 40 Then
                GetMinMax(Items(i).T1, limits.Min.T1, limits.Max.T1)
                GetMinMax(Items(i).T2, limits.Min.T2, limits.Max.T2)
                GetMinMax(Items(i).T3, limits.Min.T3, limits.Max.T3)
                GetMinMax(Items(i).P1, limits.Min.P1, limits.Max.P1)
            End If
        Next
        Select Case strLanguage
            Case "IT"
                strFineciclo = "Fine Ciclo OK"
            Case "EN"
                strFineciclo = "Cycle OK"
            Case "DE"
                strFineciclo = "Zyklus OK"
            Case "FR"
                strFineciclo = "Cycle OK"
            Case "ES"
                strFineciclo = "Ciclo OK"
        End Select
        ' Reads the last sample, so the list must not be empty. An Allarme above 1 is shown as an
        ' alarm code offset by 1000; for example, 1005 becomes A5. A value of exactly 1 shows the
        ' end-of-cycle text, and 0 or below leaves the status blank.
        If Items(num - 1).Allarme > 1 Then
            strStato = "A" & Convert.ToString(Items(num - 1).Allarme - 1000)
        ElseIf (Items(num - 1).Allarme = 1) Then
            strStato = strFineciclo
        End If
        ' Temperatures are divided by 100 with two decimals, and pressure by 1000 with three.
        MsgBox((limits.Min.T1 / 100).ToString("##0.00") & " < T1 < " & (limits.Max.T1 / 100).ToString("##0.00") & vbLf & (limits.Min.T2 / 100).ToString("##0.00") & " < T2 < " & (limits.Max.T2 / 100).ToString("##0.00") & vbLf & (limits.Min.P1 / 1000).ToString("##0.000") & " < P < " & (limits.Max.P1 / 1000).ToString("##0.000") & vbLf & "Stato: " & strStato, MsgBoxStyle.Information, "Valori limite")
    End Sub
    ''' <summary>
    ''' Over samples with UB_CycleStep 40, index 0 receives the lower of the T1 and T2 minimums, and
    ''' index 1 receives the higher of their maximums. Index 2 stays 0. With no such samples the
    ''' result is 32767 and 0. The result is typed as System.Array, so callers must cast it to read
    ''' it as Integer().
    ''' </summary>
    Public Function Massimali() As System.Array
        Dim limits As New StdlinDataAnalogLimit
        Dim i As Integer
        Dim maxExtremeTemp As Integer() = New Integer() {0, 0, 0}
        For i = 0 To num - 1
            If Items(i).UB_CycleStep = 40 Then
                GetMinMax(Items(i).T1, limits.Min.T1, limits.Max.T1)
                GetMinMax(Items(i).T2, limits.Min.T2, limits.Max.T2)
            End If
        Next
        If limits.Min.T1 < limits.Min.T2 Then
            maxExtremeTemp(0) = limits.Min.T1
        Else
            maxExtremeTemp(0) = limits.Min.T2
        End If

        If limits.Max.T1 < limits.Max.T2 Then
            maxExtremeTemp(1) = limits.Max.T2
        Else
            maxExtremeTemp(1) = limits.Max.T1
        End If
        Return maxExtremeTemp
    End Function
    ''' <summary>
    ''' The two comparisons are independent, so the first reading between the seeds sets both min
    ''' and max. The reading is an Object, so the comparisons are resolved at run time, and the
    ''' result is stored into a Short.
    ''' </summary>
    Private Sub GetMinMax(ByVal c As Object, ByRef min As Short, ByRef max As Short)
        If c > max Then max = c
        If c < min Then min = c
    End Sub

End Class

''' <summary>
''' Holds the running maxima and minima as two StdlinData records. Each Max field starts at 0 and
''' each Min field at the largest value of its type, so the first comparison replaces the minimum. A
''' maximum stays 0 unless a reading above 0 arrives.
''' </summary>
Public Class StdlinDataAnalogLimit
    Public Max As New StdlinData
    Public Min As New StdlinData
    Sub New()
        Max.Data = 0
        Max.T1 = 0
        Max.T2 = 0
        Max.T3 = 0
        Max.P1 = 0
        Max.Vrete = 0
        Max.CleanWaterLvl = 0
        Max.WasteWaterLvl = 0
        Max.HeaterPower = 0
        Max.MB_Tboard = 0
        Max.UB_Tboard = 0
        Max.UB_WaterUsed = 0

        Min.Data = Long.MaxValue
        Min.T1 = Short.MaxValue
        Min.T2 = Short.MaxValue
        Min.T3 = Short.MaxValue
        Min.P1 = Short.MaxValue
        Min.Vrete = Integer.MaxValue
        Min.CleanWaterLvl = Integer.MaxValue
        Min.WasteWaterLvl = Integer.MaxValue
        Min.HeaterPower = Byte.MaxValue
        Min.MB_Tboard = Integer.MaxValue
        Min.UB_Tboard = Integer.MaxValue
        Min.UB_WaterUsed = Integer.MaxValue

    End Sub


End Class

''' <summary>
''' Stores copies of HeaderData records with the same growth rule as StdlinDataList: one slot always
''' exists, and only indexes below num are filled.
''' </summary>
Public Class HeaderDataList

    Public Items(0) As HeaderData
    Private num As Integer

    Sub New()
        num = 0
    End Sub

    Public Sub Add(ByRef d As HeaderData)
        ReDim Preserve Items(num)
        Items(num) = New HeaderData
        d.CloneTo(Items(num))
        num += 1
    End Sub
    Public Sub Clear()
        num = 0
        ReDim Items(num)
    End Sub

    Public Function Count() As Integer
        Return num
    End Function


End Class

''' <summary>
''' Stores copies of SignedData records with the same slot and count rules as the other lists.
''' </summary>
Public Class SignedDataList

    Public Items(0) As SignedData
    Private num As Integer

    Sub New()
        num = 0
    End Sub

    Public Sub Add(ByRef d As SignedData)
        ReDim Preserve Items(num)
        Items(num) = New SignedData
        d.CloneTo(Items(num))
        num += 1
    End Sub
    Public Sub Clear()
        num = 0
        ReDim Items(num)
    End Sub

    Public Function Count() As Integer
        Return num
    End Function

End Class

''' <summary>
''' One row of the folder list: a log's file name and the outcome of its cycle.
''' </summary>
Public Class LOG_Element
    Public LogName As String = ""
    Public Outcome As String = ""
End Class

''' <summary>
''' Works like the other lists, but it copies the two string fields itself and reports its count
''' through NItems instead of Count.
''' </summary>
Public Class Log_List

    Public Items(0) As LOG_Element
    Private num As Integer = 0

    ''' <summary>
    ''' Stores a copy, so the caller may fill and add the same element again.
    ''' </summary>
    Public Sub Add(ByRef d As LOG_Element)
        ReDim Preserve Items(num)
        Items(num) = New LOG_Element With {.LogName = d.LogName, .Outcome = d.Outcome}
        num += 1
    End Sub
    ''' <summary>
    ''' Leaves one empty slot, so Items(0) is Nothing until the next Add.
    ''' </summary>
    Public Sub Clear()
        num = 0
        ReDim Items(num)
    End Sub

    Public Function NItems() As Integer
        Return num
    End Function

End Class
