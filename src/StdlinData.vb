' Decodes a fixed 43-byte record into public fields, reading multi-byte values in little-endian
' order (lowest byte first). BuildData is the entry point: it rejects an array of any other
' length, then fills each field through the shared helpers BytesToNum, GetInt16 and BitOfByte.
' Bytes 36 to 40 carry single flags, each unpacked into its own field as 0 or 1. ControlloCRC
' checks the record against the CRC field, so it gives a meaningful answer only after BuildData
' has read the same array. CloneTo copies the values into another instance.
Option Explicit On

Public Class StdlinData
    ''' <summary>
    ''' Exact length BuildData accepts; offsets 0 to 40 hold data and 41 to 42 hold CRC.
    ''' </summary>
    Friend Const TOTALBYTE As Integer = 43
    ''' <summary>
    ''' Its character codes are added into the checksum sum in ControlloCRC, along with the record
    ''' bytes.
    ''' </summary>
    Private Const STARTMSG As String = "STDLIN"

    'Variabili da loggare!!!
    Public Data As Long = 0 'codice due data in un long (unsigned)
    ''' <summary>
    ''' BuildData does not set this field and CloneTo does not copy it; the same holds for
    ''' StartData.
    ''' </summary>
    Public StartedData As Long = 0 'codice due data in un long (unsigned) [Solo data di avvio]
    Public StartData As Long = 0 'codice Data di Avvio ciclo
    Public TimeLeft As Long = 0 '[Secondi]

    Public T1 As Integer = 0
    Public T2 As Integer = 0
    Public T3 As Integer = 0
    ''' <summary>
    ''' The only signed field; GetInt16 turns its raw 0 to 65535 value into -32768 to 32767.
    ''' </summary>
    Public P1 As Short = 0
    Public Vrete As Integer = 0
    Public MB_Tboard As Integer = 0
    Public UB_Tboard As Integer = 0
    Public MB_Engine As Integer = 0
    ''' <summary>
    ''' Not decoded by BuildData, but CloneTo copies it, as it does WasteWaterLvl.
    ''' </summary>
    Public CleanWaterLvl As Integer = 0
    Public WasteWaterLvl As Integer = 0
    Public HeaterPower As Byte = 0
    Public ErroreRES As Byte = 0
    Public UB_MainStatus As Integer = 0
    Public UB_CycleStep As Byte = 0
    Public UB_CycleSubStep As Byte = 0
    Public Allarme As Integer = 0
    Public UB_WaterUsed As Integer = 0
    Public MB_PWM_MOT As Byte = 0
    Public MB_PWM_MAG As Byte = 0
    ''' <summary>
    ''' This and the following flag fields hold 0 or 1, as returned by BitOfByte.
    ''' </summary>
    Public Status_Switch_Magnet As Byte = 0
    Public Status_Switch_Door As Byte = 0
    Public Status_Switch_Lockin As Byte = 0
    Public Status_Switch_Lockout As Byte = 0
    Public Status_CleanWaterMin As Byte = 0
    Public Status_CleanWaterMax As Byte = 0
    Public Status_WasteWaterMax As Byte = 0
    Public Status_DirMotore As Byte = 0
    Public Status_DirMagnete As Byte = 0
    Public MB_In_MacchinaChiusa As Byte = 0
    Public UB_In_MacchinaChiusa As Byte = 0
    Public HeaterRelay As Byte = 0
    Public Out_FAN As Byte = 0
    Public Status_OUT24_EV10 As Byte = 0
    Public Status_OUT24_EV9 As Byte = 0
    Public Status_OUT24_EV8 As Byte = 0
    Public Status_OUT24_EV7 As Byte = 0
    Public Status_OUT24_EV6 As Byte = 0
    Public Status_OUT24_EV5 As Byte = 0
    Public Status_OUT24_EV4 As Byte = 0
    Public Status_OUT24_EV3 As Byte = 0
    Public Status_OUT24_EV2 As Byte = 0
    Public Status_OUT24_EV1 As Byte = 0
    Public Out_OUT230_F As Byte = 0
    Public Out_OUT230_E As Byte = 0
    Public Out_OUT230_D As Byte = 0
    Public Out_OUT230_C As Byte = 0
    Public Out_OUT230_B As Byte = 0
    Public Out_OUT230_A As Byte = 0
    Public Out_OUT24_EV10 As Byte = 0
    Public Out_OUT24_EV9 As Byte = 0
    Public Out_OUT24_EV8 As Byte = 0
    Public Out_OUT24_EV7 As Byte = 0
    Public Out_OUT24_EV6 As Byte = 0
    Public Out_OUT24_EV5 As Byte = 0
    Public Out_OUT24_EV4 As Byte = 0
    Public Out_OUT24_EV3 As Byte = 0
    Public Out_OUT24_EV2 As Byte = 0
    Public Out_OUT24_EV1 As Byte = 0
    Public CRC As Integer = 0

    ''' <summary>
    ''' Returns -1 and leaves every field unchanged when the length is wrong, otherwise 0; it does
    ''' not verify CRC. A Nothing array fails at d.Length.
    ''' </summary>
    Public Function BuildData(ByRef d As Byte()) As Integer
        If d.Length <> TOTALBYTE Then
            Return -1
        End If

        ' Little-endian read: bytes 0x10, 0x27, 0, 0 give 0x2710 = 10000.
        Me.Data = BytesToNum(d, 0, 4)
        Me.TimeLeft = BytesToNum(d, 4, 4)
        Me.T1 = BytesToNum(d, 8, 2)
        Me.T2 = BytesToNum(d, 10, 2)
        Me.T3 = BytesToNum(d, 12, 2)
        Me.P1 = GetInt16(BytesToNum(d, 14, 2))
        Me.Vrete = BytesToNum(d, 16, 2)
        Me.MB_Tboard = BytesToNum(d, 18, 2)
        Me.UB_Tboard = BytesToNum(d, 20, 2)
        Me.MB_Engine = BytesToNum(d, 22, 2)
        ' Single-byte reads return 0 to 255, so narrowing the Long into a Byte field always fits.
        Me.HeaterPower = BytesToNum(d, 24, 1)
        Me.ErroreRES = BytesToNum(d, 25, 1)
        Me.UB_MainStatus = BytesToNum(d, 26, 2)
        Me.UB_CycleStep = BytesToNum(d, 28, 1)
        Me.UB_CycleSubStep = BytesToNum(d, 29, 1)
        Me.Allarme = BytesToNum(d, 30, 2)
        Me.UB_WaterUsed = BytesToNum(d, 32, 2)
        Me.MB_PWM_MOT = BytesToNum(d, 34, 1)
        Me.MB_PWM_MAG = BytesToNum(d, 35, 1)
        ' Bits are read from 7 down to 0 within each byte; bit 3 of byte 36 is not read into any
        ' field.
        Me.Status_Switch_Magnet = BitOfByte(d, 36, 7)
        Me.Status_Switch_Door = BitOfByte(d, 36, 6)
        Me.Status_Switch_Lockin = BitOfByte(d, 36, 5)
        Me.Status_Switch_Lockout = BitOfByte(d, 36, 4)
        Me.Status_CleanWaterMin = BitOfByte(d, 36, 2)
        Me.Status_CleanWaterMax = BitOfByte(d, 36, 1)
        Me.Status_WasteWaterMax = BitOfByte(d, 36, 0)
        Me.Status_DirMotore = BitOfByte(d, 37, 7)
        Me.Status_DirMagnete = BitOfByte(d, 37, 6)
        Me.MB_In_MacchinaChiusa = BitOfByte(d, 37, 5)
        Me.UB_In_MacchinaChiusa = BitOfByte(d, 37, 4)
        Me.HeaterRelay = BitOfByte(d, 37, 3)
        Me.Out_FAN = BitOfByte(d, 37, 2)
        ' The EV numbering continues across bytes: EV10 and EV9 use the two low bits here, and EV8
        ' to EV1 fill byte 38. The Out_ flags repeat this layout in bytes 39 and 40.
        Me.Status_OUT24_EV10 = BitOfByte(d, 37, 1)
        Me.Status_OUT24_EV9 = BitOfByte(d, 37, 0)
        Me.Status_OUT24_EV8 = BitOfByte(d, 38, 7)
        Me.Status_OUT24_EV7 = BitOfByte(d, 38, 6)
        Me.Status_OUT24_EV6 = BitOfByte(d, 38, 5)
        Me.Status_OUT24_EV5 = BitOfByte(d, 38, 4)
        Me.Status_OUT24_EV4 = BitOfByte(d, 38, 3)
        Me.Status_OUT24_EV3 = BitOfByte(d, 38, 2)
        Me.Status_OUT24_EV2 = BitOfByte(d, 38, 1)
        Me.Status_OUT24_EV1 = BitOfByte(d, 38, 0)
        Me.Out_OUT230_F = BitOfByte(d, 39, 7)
        Me.Out_OUT230_E = BitOfByte(d, 39, 6)
        Me.Out_OUT230_D = BitOfByte(d, 39, 5)
        Me.Out_OUT230_C = BitOfByte(d, 39, 4)
        Me.Out_OUT230_B = BitOfByte(d, 39, 3)
        Me.Out_OUT230_A = BitOfByte(d, 39, 2)
        Me.Out_OUT24_EV10 = BitOfByte(d, 39, 1)
        Me.Out_OUT24_EV9 = BitOfByte(d, 39, 0)
        Me.Out_OUT24_EV8 = BitOfByte(d, 40, 7)
        Me.Out_OUT24_EV7 = BitOfByte(d, 40, 6)
        Me.Out_OUT24_EV6 = BitOfByte(d, 40, 5)
        Me.Out_OUT24_EV5 = BitOfByte(d, 40, 4)
        Me.Out_OUT24_EV4 = BitOfByte(d, 40, 3)
        Me.Out_OUT24_EV3 = BitOfByte(d, 40, 2)
        Me.Out_OUT24_EV2 = BitOfByte(d, 40, 1)
        Me.Out_OUT24_EV1 = BitOfByte(d, 40, 0)
        ' Read from the last two bytes only; ControlloCRC does the comparison.
        Me.CRC = BytesToNum(d, 41, 2)

        Return 0
    End Function

    ''' <summary>
    ''' Example: 65535 becomes -1, 32768 becomes -32768, and 32767 stays as it is. Callers pass
    ''' two-byte values, so the result always fits in a Short.
    ''' </summary>
    Private Function GetInt16(v As Long) As Short
        If v > 32767 Then
            v = v - 65536
        End If
        Return CType(v, Short)
    End Function

    ''' <summary>
    ''' Sums bytes 0 to 40 and the character codes of STARTMSG, then compares the total with Me.CRC.
    ''' The sum is not reduced to 16 bits, so it must equal the stored value exactly.
    ''' </summary>
    Private Function ControlloCRC(ByRef d As Byte()) As Boolean
        Dim i As Integer
        Dim somma As Long = 0

        ' Stops at 40 so that the two CRC bytes are left out of their own sum.
        For i = 0 To 40
            somma += d(i)
        Next

        For i = 0 To STARTMSG.Length - 1
            somma += Asc(STARTMSG(i))
        Next

        If somma = Me.CRC Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds one character per byte through ConvertToChar. For example, bytes 1 and 12 give "1C".
    ''' </summary>
    Friend Shared Function SBytesToStr(ByRef d As Byte(), start As Integer, len As Integer) As String
        Dim i As Integer
        Dim res As String = ""
        Dim c As Byte
        For i = 0 To len - 1
            c = d(i + start)
            res += ConvertToChar(c)
        Next
        Return res
    End Function

    ''' <summary>
    ''' Values 0 to 9 map to '0' to '9' and 10 to 15 map to 'A' to 'F'. Larger values go on past
    ''' 'F', so 16 gives 'G'.
    ''' </summary>
    Private Shared Function ConvertToChar(v As Byte) As Char
        If (v < 10) Then
            Return Chr(v + 48)
        End If
        Return Chr(v + 55)
    End Function

    ''' <summary>
    ''' Adds byte i shifted left by 8*i bits. For example, bytes 0x01, 0x02 give 0x0201 = 513.
    ''' </summary>
    Friend Shared Function BytesToNum(ByRef d As Byte(), start As Integer, len As Integer) As Long
        Dim i As Integer
        Dim res As Long = 0
        Dim mult As Long
        For i = 0 To len - 1
            ' Widening into a Long before shifting keeps a fourth byte shifted by 24 from being
            ' cut off or turning negative.
            mult = d(i + start)
            mult <<= (8 * i)
            res += mult
        Next
        Return res
    End Function

    ''' <summary>
    ''' Returns 1 when bit pos (0 = least significant) of d(start) is set, otherwise 0. A pos above
    ''' 7 makes the mask overflow the Byte conversion.
    ''' </summary>
    Private Function BitOfByte(ByRef d As Byte(), start As Integer, pos As Byte) As Long
        Dim b As Byte = 0
        Dim bit As Byte = 0

        b = CType(1 << pos, Byte)
        bit = d(start)

        b = bit And b
        If b <> 0 Then
            Return 1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Overwrites dest field by field, so dest must already exist; StartedData and StartData are
    ''' not copied.
    ''' </summary>
    Public Sub CloneTo(ByRef dest As StdlinData)
        dest.Data = Me.Data
        dest.TimeLeft = Me.TimeLeft
        dest.T1 = Me.T1
        dest.T2 = Me.T2
        dest.T3 = Me.T3
        dest.P1 = Me.P1
        dest.Vrete = Me.Vrete
        dest.MB_Tboard = Me.MB_Tboard
        dest.UB_Tboard = Me.UB_Tboard
        dest.MB_Engine = Me.MB_Engine
        dest.CleanWaterLvl = Me.CleanWaterLvl
        dest.WasteWaterLvl = Me.WasteWaterLvl
        dest.HeaterPower = Me.HeaterPower
        dest.ErroreRES = Me.ErroreRES
        dest.UB_MainStatus = Me.UB_MainStatus
        dest.UB_CycleStep = Me.UB_CycleStep
        dest.UB_CycleSubStep = Me.UB_CycleSubStep
        dest.Allarme = Me.Allarme
        dest.UB_WaterUsed = Me.UB_WaterUsed
        dest.MB_PWM_MOT = Me.MB_PWM_MOT
        dest.MB_PWM_MAG = Me.MB_PWM_MAG
        dest.Status_Switch_Magnet = Me.Status_Switch_Magnet
        dest.Status_Switch_Door = Me.Status_Switch_Door
        dest.Status_Switch_Lockin = Me.Status_Switch_Lockin
        dest.Status_Switch_Lockout = Me.Status_Switch_Lockout
        dest.Status_CleanWaterMin = Me.Status_CleanWaterMin
        dest.Status_CleanWaterMax = Me.Status_CleanWaterMax
        dest.Status_WasteWaterMax = Me.Status_WasteWaterMax
        dest.Status_DirMotore = Me.Status_DirMotore
        dest.Status_DirMagnete = Me.Status_DirMagnete
        dest.MB_In_MacchinaChiusa = Me.MB_In_MacchinaChiusa
        dest.UB_In_MacchinaChiusa = Me.UB_In_MacchinaChiusa
        dest.HeaterRelay = Me.HeaterRelay
        dest.Out_FAN = Me.Out_FAN
        dest.Status_OUT24_EV10 = Me.Status_OUT24_EV10
        dest.Status_OUT24_EV9 = Me.Status_OUT24_EV9
        dest.Status_OUT24_EV8 = Me.Status_OUT24_EV8
        dest.Status_OUT24_EV7 = Me.Status_OUT24_EV7
        dest.Status_OUT24_EV6 = Me.Status_OUT24_EV6
        dest.Status_OUT24_EV5 = Me.Status_OUT24_EV5
        dest.Status_OUT24_EV4 = Me.Status_OUT24_EV4
        dest.Status_OUT24_EV3 = Me.Status_OUT24_EV3
        dest.Status_OUT24_EV2 = Me.Status_OUT24_EV2
        dest.Status_OUT24_EV1 = Me.Status_OUT24_EV1
        dest.Out_OUT230_F = Me.Out_OUT230_F
        dest.Out_OUT230_E = Me.Out_OUT230_E
        dest.Out_OUT230_D = Me.Out_OUT230_D
        dest.Out_OUT230_C = Me.Out_OUT230_C
        dest.Out_OUT230_B = Me.Out_OUT230_B
        dest.Out_OUT230_A = Me.Out_OUT230_A
        dest.Out_OUT24_EV10 = Me.Out_OUT24_EV10
        dest.Out_OUT24_EV9 = Me.Out_OUT24_EV9
        dest.Out_OUT24_EV8 = Me.Out_OUT24_EV8
        dest.Out_OUT24_EV7 = Me.Out_OUT24_EV7
        dest.Out_OUT24_EV6 = Me.Out_OUT24_EV6
        dest.Out_OUT24_EV5 = Me.Out_OUT24_EV5
        dest.Out_OUT24_EV4 = Me.Out_OUT24_EV4
        dest.Out_OUT24_EV3 = Me.Out_OUT24_EV3
        dest.Out_OUT24_EV2 = Me.Out_OUT24_EV2
        dest.Out_OUT24_EV1 = Me.Out_OUT24_EV1
        dest.CRC = Me.CRC
    End Sub

End Class
