Imports System.Runtime.CompilerServices
Imports iTextSharp.text

''' <summary>
''' elaboraDati and MakePDF use a Phrase as a list of lines, one item per Add.
''' </summary>
Public Module PhraseLines
    ''' <summary>
    ''' Appends the text as a new Chunk of its own. Phrase.Add(IElement) would merge it into the
    ''' chunk before it, so the List base is called instead.
    ''' </summary>
    <Extension()>
    Public Sub Add(ByVal frase As Phrase, ByVal riga As String)
        DirectCast(frase, List(Of IElement)).Add(New Chunk(riga))
    End Sub
End Module
