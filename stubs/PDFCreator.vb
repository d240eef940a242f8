' Stand-in for the PDFCreator printer's COM class, which Module1.Gene_PDF drives. It stands for a
' PDF printer named "PDFCreator": with autosave on, cPrintFile writes a one-page A4 PDF of the
' printed file into the autosave folder, an image drawn at the top left (1 px to 1 pt), any other
' file as a line of text naming it.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text

Namespace PDFCreator

    Public Class clsPDFCreator
        Private Const NOM_IMPRIMANTE As String = "PDFCreator"
        Private ReadOnly options As New Dictionary(Of String, Object)

        Public Property cDefaultPrinter As String = ""
        ''' <summary>
        ''' Stored but never read in this stub. In PDFCreator, setting it stops or restarts the
        ''' printer.
        ''' </summary>
        Public Property cPrinterStop As Boolean

        Public Property cOption(ByVal PropertyName As String) As Object
            Get
                If options.ContainsKey(PropertyName) Then Return options(PropertyName)
                Return ""
            End Get
            Set(ByVal value As Object)
                options(PropertyName) = value
            End Set
        End Property

        ''' <summary>
        ''' Always returns True and starts nothing here. In PDFCreator, cStart launches the program
        ''' and reports whether that succeeded.
        ''' </summary>
        Public Function cStart(Optional ByVal Params As String = "", Optional ByVal ForceInitialize As Boolean = False) As Boolean
            Return True
        End Function

        Public Sub cPrintFile(ByVal Filename As String)
            ' The stub writes the PDF itself before returning and uses no printer. PDFCreator's
            ' cPrintFile sends the file to the printer, and its own process saves the PDF later.
            If cDefaultPrinter <> NOM_IMPRIMANTE OrElse CStr(cOption("UseAutosave")) <> "1" OrElse Not File.Exists(Filename) Then Exit Sub
            Dim contenu As String
            Dim ressource As String
            Dim objet5 As Byte()
            Dim image As Image = Nothing
            Try
                image = Image.FromFile(Filename)
            Catch ex As Exception
            End Try
            If image Is Nothing Then
                contenu = "BT /F1 12 Tf 72 700 Td (" & Path.GetFileName(Filename).Replace("\", "\\").Replace("(", "\(").Replace(")", "\)") & ") Tj ET"
                ressource = "/Font << /F1 5 0 R >>"
                objet5 = Latin1("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>")
            Else
                Dim jpeg As New MemoryStream
                Using image
                    image.Save(jpeg, ImageFormat.Jpeg)
                    contenu = "q " & image.Width & " 0 0 " & image.Height & " 0 " & (842 - image.Height) & " cm /Im0 Do Q"
                    objet5 = Latin1("<< /Type /XObject /Subtype /Image /Width " & image.Width & " /Height " & image.Height &
                                    " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " & jpeg.Length & " >>" & vbLf & "stream" & vbLf)
                End Using
                objet5 = Concat(objet5, jpeg.ToArray(), Latin1(vbLf & "endstream"))
                ressource = "/XObject << /Im0 5 0 R >>"
            End If
            Dim objets As New List(Of Byte())
            objets.Add(Latin1("<< /Type /Catalog /Pages 2 0 R >>"))
            objets.Add(Latin1("<< /Type /Pages /Kids [3 0 R] /Count 1 >>"))
            objets.Add(Latin1("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << " & ressource & " >> /Contents 4 0 R >>"))
            objets.Add(Latin1("<< /Length " & Latin1(contenu).Length & " >>" & vbLf & "stream" & vbLf & contenu & vbLf & "endstream"))
            objets.Add(objet5)
            EcrirePDF(CStr(cOption("AutosaveDirectory")) & CStr(cOption("AutosaveFilename")), objets)
        End Sub

        Private Shared Sub EcrirePDF(ByVal chemin As String, ByVal objets As List(Of Byte()))
            Using pdf As New MemoryStream
                Dim positions As New List(Of Long)
                pdf.Write(Latin1("%PDF-1.4" & vbLf), 0, 9)
                For i As Integer = 0 To objets.Count - 1
                    positions.Add(pdf.Position)
                    Dim octets As Byte() = Concat(Latin1((i + 1) & " 0 obj" & vbLf), objets(i), Latin1(vbLf & "endobj" & vbLf))
                    pdf.Write(octets, 0, octets.Length)
                Next
                Dim xref As Long = pdf.Position
                Dim fin As New StringBuilder("xref" & vbLf & "0 " & (objets.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each position As Long In positions
                    fin.Append(position.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                fin.Append("trailer" & vbLf & "<< /Size " & (objets.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
                Dim octetsFin As Byte() = Latin1(fin.ToString())
                pdf.Write(octetsFin, 0, octetsFin.Length)
                File.WriteAllBytes(chemin, pdf.ToArray())
            End Using
        End Sub

        Private Shared Function Latin1(ByVal texte As String) As Byte()
            Return Encoding.GetEncoding(28591).GetBytes(texte)
        End Function

        Private Shared Function Concat(ByVal ParamArray parties As Byte()()) As Byte()
            Dim resultat As New List(Of Byte)
            For Each partie As Byte() In parties
                resultat.AddRange(partie)
            Next
            Return resultat.ToArray()
        End Function
    End Class

End Namespace
