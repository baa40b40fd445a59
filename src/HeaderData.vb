Option Explicit On

''' <summary>
''' The HEADER record that opens a log: a 77-byte body after its 6-character tag.
''' </summary>
Public Class HeaderData
    Friend Const TOTALBYTE As Integer = 77

    Public Data As Long = 0 'secondi dal 1/1/1970; 0 se la macchina non l'ha impostata
    Public AC_SerialNumber As String = ""
    Public AC_TotCicli As Long = 0
    Public CicloCorrente As Byte = 0 'tipo di ciclo, vedi FaseCiclo.NomeCiclo
    Public FW_SERIES As String = ""
    Public FW_RELEASE As String = ""

    ''' <summary>
    ''' Returns -1 and leaves every field unchanged when the record is not exactly 77 bytes;
    ''' otherwise fills the fields and returns 0. Bytes 43 to 76 are not read.
    ''' </summary>
    Public Function BuildData(ByRef d As Byte()) As Integer
        If d.Length <> TOTALBYTE Then
            Return -1
        End If

        Me.Data = StdlinData.BytesToNum(d, 0, 4)
        Me.AC_SerialNumber = StdlinData.SBytesToStr(d, 4, 10)
        Me.AC_TotCicli = StdlinData.BytesToNum(d, 14, 4)
        Me.CicloCorrente = StdlinData.BytesToNum(d, 18, 1)
        ' The firmware fields are ASCII text padded with NULs or blanks.
        Me.FW_SERIES = Text.Encoding.ASCII.GetString(d, 19, 16).TrimEnd(Chr(0), " "c)
        Me.FW_RELEASE = Text.Encoding.ASCII.GetString(d, 35, 8).TrimEnd(Chr(0), " "c)

        Return 0
    End Function

    ''' <summary>
    ''' Takes the date of a STDLIN record, for a header whose machine left Data at 0.
    ''' </summary>
    Public Sub SetDataFromStdlin(ByRef st As StdlinData)
        Me.Data = st.Data
    End Sub

    Public Sub CloneTo(ByRef dest As HeaderData)
        dest.Data = Me.Data
        dest.AC_SerialNumber = Me.AC_SerialNumber
        dest.AC_TotCicli = Me.AC_TotCicli
        dest.CicloCorrente = Me.CicloCorrente
        dest.FW_SERIES = Me.FW_SERIES
        dest.FW_RELEASE = Me.FW_RELEASE
    End Sub

End Class
