Option Explicit On

''' <summary>
''' The SIGNED record: a 10-byte body after its 6-character tag, the signer's name and a checksum.
''' </summary>
Public Class SignedData
    Friend Const TOTALBYTE As Integer = 10
    Private Const STARTMSG As String = "SIGNED"

    ' "&&&&&&&&" when nobody signed the cycle.
    Public strSigner As String = ""
    Public CRC As Integer = 0
    Private nome(7) As Byte

    ''' <summary>
    ''' Returns -1 and leaves every field unchanged when the record is not exactly 10 bytes;
    ''' otherwise reads the name (bytes 0 to 7) and the checksum (bytes 8 and 9) and returns 0.
    ''' </summary>
    Public Function BuildData(ByRef d As Byte()) As Integer
        If d.Length <> TOTALBYTE Then
            Return -1
        End If

        Array.Copy(d, nome, 8)
        Me.strSigner = Text.Encoding.ASCII.GetString(d, 0, 8).TrimEnd(Chr(0), " "c)
        Me.CRC = StdlinData.BytesToNum(d, 8, 2)

        Return 0
    End Function

    ''' <summary>
    ''' True when the checksum equals the sum of the eight name bytes plus the character codes of
    ''' "SIGNED".
    ''' </summary>
    Public Function ControlloCRC() As Boolean
        Dim somma As Long = 0
        For Each b As Byte In nome
            somma += b
        Next
        For Each c As Char In STARTMSG
            somma += Asc(c)
        Next
        Return somma = Me.CRC
    End Function

    Public Sub CloneTo(ByRef dest As SignedData)
        dest.strSigner = Me.strSigner
        dest.CRC = Me.CRC
        nome.CopyTo(dest.nome, 0)
    End Sub

End Class
