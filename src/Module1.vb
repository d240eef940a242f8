Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text


Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Management
Imports Microsoft.VisualBasic


Module Module1
    Public FicXML As String = Application.StartupPath & IO.Path.DirectorySeparatorChar & "configuration.xml"
    Public G_FicGet(100) As String
    Public G_indice As Int16 = 0
    Public G_max As Int16 = 0
    Public PRM_PATH_O As String
    Public PRM_PATH_T As String
    Public PRM_PATH_W As String = "C:\temp.TALBETIA"
    Public PRM_KEY As String
    Public PRM_PATH As String
    Public PRM_DELAY As Integer = 3
    Public PRM_DEF_PRINTER As String = ""
    Public PRM_DEF_TEMP As String = ""
    Public PRM_IMP_PDF As String = ""
    Public TST_PDF As Int16 = 0
    Public PRM_IND As Integer = 0
    Public PRM_HISTO As String
    Private Const SLEEPTIME As Integer = 1000 ' Milliseconds = 1 second

    Private Sub Sleep(ByVal dwMilliseconds As Integer)
        System.Threading.Thread.Sleep(dwMilliseconds)
    End Sub

    Public Sub Main()
        If InitCybinfo() Then Application.Run(Travail)
    End Sub



    Public Function VerifLicence(ByVal affiche As String) As Boolean

        Dim I3 As Int16, txtS As String
        Dim cmpt As Int16
        Dim Temp As String, TmpS As String
        Dim strKey As String = GetMACAddress()

        If affiche <> "" Then
            strKey = affiche
        End If
        Temp = ""
        TmpS = ""
        ' Only positions 1 to 15 are read. On a colon-separated MAC address such as
        ' "AA:BB:CC:DD:EE:FF", that covers the first five bytes, so the last byte never changes
        ' the key.
        For I3 = 1 To 15

            txtS = Mid$(strKey, I3, 1)
            ' Colons only separate the bytes and add nothing to the key.
            If txtS = ":" Then GoTo Suiv
            Select Case txtS
                Case "0"
                    TmpS = "X"
                Case "1"
                    TmpS = "7"
                Case "2"
                    TmpS = "B"
                Case "3"
                    TmpS = "5"
                Case "4"
                    TmpS = "Y"
                Case "5"
                    TmpS = "D1"
                Case "6"
                    TmpS = "74"
                Case "7"
                    TmpS = "W"
                Case "8"
                    TmpS = "HZ"
                Case "9"
                    TmpS = "F"
                Case "A"
                    TmpS = "L"
                Case "B"
                    TmpS = "3B"
                Case "C"
                    TmpS = "32"
                Case "D"
                    TmpS = "U"
                Case "E"
                    TmpS = "28"
                Case "F"
                    TmpS = "C"

            End Select
            ' Each recognised hex character adds one or two characters, so the key length changes
            ' with the address.
            Temp = Temp & TmpS
Suiv:
        Next I3
        ' A non-empty argument replaces the local MAC address, and the derived key is shown, so a
        ' key can be computed for another machine.
        If affiche <> "" Then MsgBox(Temp)
        ' The derived string must equal the KEY element read by InitCybinfo exactly, character for
        ' character.
        If Temp = PRM_KEY Then Return True Else Return False

    End Function

    Public Function GetMACAddress() As String

        Dim mc As ManagementClass
        Dim mo As ManagementObject
        Dim sMacAddress As String
        mc = New ManagementClass("Win32_NetworkAdapterConfiguration")
        Dim moc As ManagementObjectCollection = mc.GetInstances()
        sMacAddress = String.Empty
        ' Only the first IP-enabled adapter is used. With none, String.Empty is returned.
        For Each mo In moc
            If CBool(mo("IPEnabled")) = True Then
                sMacAddress = mo("MacAddress").ToString()
                mo.Dispose()
                Exit For
            End If
            mo.Dispose()
        Next
        Return sMacAddress
    End Function
    Public Function GenePS(ByVal nameFichier As String, ByVal ResultFichier As String, _
                                         ByVal AR As String) As String
        Dim objWord As New Word.Application
        If Dir(nameFichier, vbNormal) <> "" Then
            objWord.Visible = True
            objWord.WordBasic.Fileopen(nameFichier)

            ' The print job goes to "totoA.prn", a path relative to the current directory.
            objWord.PrintOut(True, False, Word.WdPrintOutRange.wdPrintAllDocument, "totoA.prn")
            objWord.WordBasic.close(nameFichier)
            Return "tampon effectué"
        Else
            Return "acte administratif inexistant"
        End If
    End Function

    Function IsFileOpen(ByVal strFic As String) As Boolean

        On Error Resume Next

        Dim sr As StreamReader = New StreamReader(strFic)

        ' Any failure to open the file for reading is reported as True.
        If Err.Number = 0 Then

            IsFileOpen = False

            sr.Close()

            Exit Function

        End If

        'un déclenchement d'erreur signifie que le fichier

        'est utilisé

        IsFileOpen = True

    End Function
    Public Function Champ(ByVal Texte As String, ByVal Num As Integer, ByVal Delimiteur As String) As String
        Dim ValeurRetournee As String
        Dim I2 As Integer
        Dim ChampTmp As Object
        Dim TexteTmp As String
        I2 = 1 : TexteTmp = Texte
        ' This returns the Num-th field, trimmed: Champ("a; b;c;", 2, ";") gives "b". Every field
        ' up to Num must be followed by the delimiter, because otherwise Mid gets a length of -1.
        ' A Num below 1 returns Nothing.
        While I2 <= Num
            ChampTmp = InStr(1, TexteTmp, Delimiteur, CompareMethod.Binary)
            ValeurRetournee = Trim(Mid(TexteTmp, 1, CInt(ChampTmp - 1)))
            TexteTmp = Mid(TexteTmp, CInt(ChampTmp + 1))
            I2 = I2 + 1
        End While
        Return (ValeurRetournee)

    End Function

    Public Function InitCybinfo() As Boolean
        Dim RECV_ERREUR As Short
        Dim x As Short
        Dim Res As Boolean


        ' The working folder must exist before the banner image and PDF are written to it.
        If Dir(PRM_PATH_W, vbDirectory) = "" Then
            MkDir(PRM_PATH_W)
        End If

        If File.Exists(FicXML) = True Then
            GoTo LireXml
        Else
            Dim strCreateFichier As StreamWriter
            strCreateFichier = New StreamWriter(FicXML)

            strCreateFichier.WriteLine("<TALBETIA>")
            strCreateFichier.WriteLine("<REPERTOIRES>")
            strCreateFichier.WriteLine("<ORIGINE></ORIGINE>")
            strCreateFichier.WriteLine("<RESULTAT></RESULTAT>")
            strCreateFichier.WriteLine("</REPERTOIRES>")
            strCreateFichier.WriteLine("<IMPPDF>PDFCreator</IMPPDF>")
            strCreateFichier.WriteLine("<KEY></KEY>")
            strCreateFichier.WriteLine("</TALBETIA>")
            strCreateFichier.Close()
            strCreateFichier = Nothing
            ' The file is read as soon as the dialog closes, so whatever it holds then goes
            ' through the checks below.
            Configuration.ShowDialog()

        End If

LireXml:
        Dim objXMLDoc As XPathDocument = New XPathDocument(FicXML)
        Dim Nav As XPathNavigator = objXMLDoc.CreateNavigator
        Dim objXMLNodes As XPathNodeIterator = Nav.Select("TALBETIA")
        objXMLNodes.MoveNext()
        ' Each element must exist even when empty, because SelectSingleNode returns Nothing for a
        ' missing node and .Value would then fail.
        PRM_IMP_PDF = objXMLNodes.Current.SelectSingleNode("IMPPDF").Value
        PRM_KEY = objXMLNodes.Current.SelectSingleNode("KEY").Value
        objXMLNodes = Nav.Select("TALBETIA/REPERTOIRES")
        objXMLNodes.MoveNext()
        PRM_PATH_O = objXMLNodes.Current.SelectSingleNode("ORIGINE").Value
        PRM_PATH_T = objXMLNodes.Current.SelectSingleNode("RESULTAT").Value
        ' Checks run in order, and only the first failure is shown before returning False.
        If PRM_IMP_PDF = "" Then
            MsgBox("Erreur : Veuillez indiquer l'imprimante PDFCreator ", vbCritical, "Anomalie")
            Res = False : GoTo Fin_InitCybinfo
        ElseIf PRM_PATH_O = "" Then
            MsgBox("Erreur : Veuillez indiquer Le dossier des actes d'origines ", vbCritical, "Anomalie")
            Res = False : GoTo Fin_InitCybinfo
        ElseIf PRM_PATH_T = "" Then
            MsgBox("Erreur : Veuillez indiquer Le dossier des actes tamponnés", vbCritical, "Anomalie")
            Res = False : GoTo Fin_InitCybinfo
        ElseIf Dir(PRM_PATH_O, vbDirectory) = "" Then
            MsgBox("Erreur : Le dossier des actes d'origines " & PRM_PATH_O & " n'existe pas ! Merci de le créér ou de mettre à jour votre configuration", vbCritical, "Anomalie")
            Res = False : GoTo Fin_InitCybinfo
        ElseIf Dir(PRM_PATH_T, vbDirectory) = "" Then
            MsgBox("Erreur : Le dossier des actes tamponnés " & PRM_PATH_T & " n'existe pas ! Merci de le créér ou de mettre à jour votre configuration", vbCritical, "Anomalie")
            Res = False : GoTo Fin_InitCybinfo
        Else
            Res = True
        End If
Fin_InitCybinfo:
        Return (Res)

    End Function

    Public Function Gene_Image_AR(ByVal nameFichier As String, _
                                       ByVal MIAT_AR As String, ByVal MIAT_DT As String) As String
        Dim resultfichier As String

        Dim sFichierData As String

        Dim MIAT_TYP As String
        Dim MIAT_SO As String
        Dim MIAT_TYPL As String
        Dim MIAT_DATEP As String
        Dim MIAT_BUDGET As String
        Dim MIAT_TIERS As String
        Dim MIAT_TVAI As String
        Dim sFichier As String
        Dim MIAT_MONT As String
        Dim ret As Integer
        Dim TranPDF As String
        Dim AR As String
        Dim Colorfond As Color
        Dim Colortext As Color
        Dim fontStyle As String
        Dim fontSize As Int32
        Dim width As Int32
        Dim height As Int32
        Dim bmp As Bitmap
        Dim brush As SolidBrush
        Dim brushBlack As SolidBrush
        Dim font As Font
        Dim G1 As Graphics
        Dim text1Point As System.Drawing.PointF
        Dim text2Point As System.Drawing.PointF
        Dim txt1 As String
        Dim txt2 As String

        txt1 = "Reference : " & MIAT_AR
        txt2 = "Reçu le " & MIAT_DT
        If VerifLicence("") = False Then
            txt2 = txt2 & "  >> Version DEMO [ COLLECTIVITE TEST ] <<"
        End If

        Colorfond = System.Drawing.Color.White
        Colortext = System.Drawing.Color.Black

        fontStyle = "Arial"
        fontSize = 10
        height = 45
        width = 400
        ' The banner is 400 px wide and 45 px high. Text at y=5 and y=25 in 10 pt Arial fits
        ' inside it.
        bmp = New Bitmap(width, height)

        G1 = Graphics.FromImage(bmp)
        font = New Font(fontStyle, fontSize)
        text1Point = New Point(5, 5)
        text2Point = New Point(5, 25)


        brush = New SolidBrush(Colorfond)
        brushBlack = New SolidBrush(Colortext)
        ' The banner is filled with brush (white) and the text is drawn with brushBlack, giving
        ' black text on white.
        G1.FillRectangle(brush, 1, 1, width, height)
        G1.DrawString(txt1, font, brushBlack, text1Point)
        G1.DrawString(txt2, font, brushBlack, text2Point)
        G1.Dispose() : font.Dispose() : brush.Dispose() : brushBlack.Dispose()
        ' The JPEG is saved with the ".TALBETIA" extension because Gene_PDF rebuilds the path as
        ' dossier\name & extension. The extension passed next must match it.
        bmp.Save(PRM_PATH_W & IO.Path.DirectorySeparatorChar & nameFichier & ".TALBETIA", System.Drawing.Imaging.ImageFormat.Jpeg)
        bmp.Dispose()
        Gene_PDF(nameFichier, PRM_PATH_W, ".TALBETIA", "IAR_")
        ' Success is decided by the PDF in PRM_PATH_W with the IAR_ prefix, not by Gene_PDF's
        ' return value.
        If System.IO.File.Exists(PRM_PATH_W & IO.Path.DirectorySeparatorChar & "IAR_" & nameFichier & ".pdf") Then
            resultfichier = "OK"
        Else
            resultfichier = "Impossible de creer l'AR (PDF)"
        End If
        Gene_Image_AR = resultfichier

    End Function

    Public Function Gene_PDF(ByVal nameFichier As String, ByVal dossier As String, _
                                          ByVal extension As String, ByVal prefixe As String) As String

        Dim objPDFCreator As PDFCreator.clsPDFCreator
        Dim strResult As String
        Dim retMsg As String
        Dim boolRet As Boolean

        objPDFCreator = New PDFCreator.clsPDFCreator

        With objPDFCreator

            ' The default printer and autosave folder are saved before anything changes, so they
            ' can be restored after printing.
            PRM_DEF_PRINTER = .cDefaultPrinter  'on sauvegarde le nom de l'imprimante par defaut
            PRM_DEF_TEMP = .cOption("AutosaveDirectory")

            'on demarre PDFCreator
            .cStart("/NoProcessingAtStartup", "true")
            .cPrinterStop = False
            'on definit l'enregistrement automatique au format PDF
            .cOption("UseAutosave") = 1
            .cOption("UseAutosaveDirectory") = 1
            .cOption("AutosaveFormat") = 0      ' 0 = PDF
            .cOption("BitmapResolution") = 150
            .cOption("BMPColorscount") = 0
            .cOption("JPEGColorscount") = 0
            .cOption("JPEGQuality") = 90
            .cOption("Logging") = 0
            .cOption("AutosaveDirectory") = PRM_PATH_W & IO.Path.DirectorySeparatorChar    ' ex: "c:\temp\pdf\"
            ' This name must match the one tested after printing, or a PDF that was produced is
            ' reported as missing.
            .cOption("AutosaveFilename") = prefixe & nameFichier & ".pdf"
            .cOption("UseStandardAuthor") = 1
            .cOption("StandardAuthor") = "TALBETIA.ACTES Tampon Automatique"
            'On definit l'imprimante pdfcreator par defaut
            .cDefaultPrinter = PRM_IMP_PDF 'pdfcreator

            .cPrintFile(dossier & IO.Path.DirectorySeparatorChar & nameFichier & extension)
            .cPrinterStop = False
            ' The 2-second pause lets PDFCreator take the job before the printer is stopped and
            ' the defaults restored.
            Sleep(2000)

            .cPrinterStop = True

            .cDefaultPrinter = PRM_DEF_PRINTER  'on restitue l'imprimante par defaut
            .cOption("AutosaveDirectory") = PRM_DEF_TEMP  'on restitue le Directory par defaut

        End With

        TST_PDF = 0
GenerePDF:

        ' "OK" is returned only when the PDF exists in PRM_PATH_W, whatever the dossier argument
        ' was.
        If File.Exists(PRM_PATH_W & IO.Path.DirectorySeparatorChar & prefixe & nameFichier & ".pdf") = True Then
            TST_PDF = 0 : Gene_PDF = "OK" : Exit Function
        ElseIf TST_PDF < 2 Then
            TST_PDF = TST_PDF + 1 : Sleep(2000) : GoTo GenerePDF
        End If


        TST_PDF = 0
        If File.Exists(PRM_PATH_W & IO.Path.DirectorySeparatorChar & prefixe & nameFichier & ".pdf") = True Then
            Gene_PDF = "OK" : Exit Function
        Else
            Gene_PDF = "Impossible de generer PDF" : Exit Function
        End If

    End Function

    'FONCTIONS POUR ATTENTE D'EXECUTION AVEC QUITTANCE
    Sub ShellAndWaitNoRef(PathName As String, Optional WindowStyle As _
    Integer = 2, Optional WaitOnReturn As Boolean = False)

        'Réf.:  Microsoft Windows Script Host Object Model

        'saves having to obtain a reference to the WSH:
        With CreateObject("WScript.Shell")
            .Run(PathName, WindowStyle, WaitOnReturn)
        End With

    End Sub


    Sub DeleteFichier(namefichier)
        Dim I1 As Int16
        I1 = 0

        If File.Exists(namefichier) = True Then
            ' The loop makes at most five delete attempts, 200 ms apart. Setting I1 to 10 ends it
            ' as soon as the file is gone. Only the last attempt's failure is raised.
            While (I1 < 5)
                Try
                    Kill(namefichier)
                Catch ex As Exception When I1 < 4
                End Try
                Sleep(200)
                If File.Exists(namefichier) = True Then
                    GoTo Suiv
                End If
                I1 = 10
Suiv:
                I1 = I1 + 1
            End While
        End If

    End Sub


    Function GeneratePassword(minAlpha As Long, maxAlpha As Long, alphaCase As Int16, minDigit As Long, maxDigit As Long, minOther As Long, maxOther As Long) As String

        'Fonction de génération de mot de passe
        'paramètres:
        '----------
        'minAlpha:      nombre minimum de caractères alphabétiques dans le mot de passe 
        'maxAlpha:      nombre maximum de caractères alphabétiques dans le mot de passe 
        'alphaCase:     1 pour majuscule "ABCD..." ; 2 pour minuscules "abcd..." ; 3 pour alternance majuscule/minuscule "aBcD..."
        'minDigit:      nombre minimum de chiffres dans le mot de passe 
        'maxDigit:      nombre maximum de chiffres dans le mot de passe 
        'minOther:      nombre minimum de caractères spéciaux dans le mot de passe 
        'maxOther:      nombre maximum de caractères spéciaux dans le mot de passe 

        Dim nbAlpha As Long, nbDigit As Long, nbOther As Long
        Dim alpha As String, digit As String, other As String
        Dim alphanum As String, numeric As String, special As String
        Dim i As Long, j As Long, k As Long, m As Long
        Dim Temp As String
        Dim Password As String

        nbAlpha = 0
        nbDigit = 0
        nbOther = 0

        alpha = ""
        digit = ""
        other = ""
        Password = ""

        'liste de caractères alphabétiques dont les caractères ambigüs sont supprimés    
        alphanum = "ABCDEFGHIJKLMNPQRSTUVWXYZ"
        'liste de chiffres dont les caractères ambigüs sont supprimés
        numeric = "123456789"
        'liste de caractères spéciaux dont les caractères ambigüs sont supprimés
        special = "&@#§()$%_[]"

        'Génération d'une chaîne de caractères alphabétiques de longueur aléatoire à partir de la chaîne alphanum
        nbAlpha = minAlpha + Int(RndSecure() * (maxAlpha - minAlpha + 1))
        For i = 1 To nbAlpha
            alpha = alpha & Mid(alphanum, 1 + Int(RndSecure() * Len(alphanum)), 1)
        Next

        'Si demandé, changement de la casse pour tous les caractères alphabétiques
        If alphaCase = 2 Then
            'Tout en minuscule
            alpha = LCase(alpha)
        ElseIf alphaCase = 3 Then
            'Alternance majuscule/minuscule
            For i = 1 To Len(alpha) Step 2
                ' Odd positions are lowercased, so "ABCD" becomes "aBcD".
                Mid(alpha, i, 1) = LCase(Mid(alpha, i, 1))
            Next
        End If

        'Génération d'une chaîne de chiffres de longueur aléatoire à partir de la chaîne numeric
        nbDigit = minDigit + Int(RndSecure() * (maxDigit - minDigit + 1))
        For i = 1 To nbDigit
            digit = digit & Mid(numeric, 1 + Int(RndSecure() * Len(numeric)), 1)
        Next

        'Génération d'une chaîne de caractères spéciaux de longueur aléatoire à partir de la chaîne special
        nbOther = minOther + Int(RndSecure() * (maxOther - minOther + 1))
        For i = 1 To nbOther
            other = other & Mid(special, 1 + Int(RndSecure() * Len(special)), 1)
        Next

        'Génération du mot de passe à partie de chaînes précédentes et mélangé
        Password = alpha & digit & other
        j = Len(Password)
        ' A hundred random swaps mix the letters, digits and symbols so they no longer appear in
        ' blocks.
        For i = 1 To 100
            k = 1 + Int(RndSecure() * j)
            m = 1 + Int(RndSecure() * j)
            Temp = Mid(Password, k, 1)
            Mid(Password, k, 1) = Mid(Password, m, 1)
            Mid(Password, m, 1) = Temp
        Next

        GeneratePassword = Password

    End Function

    ''' <summary>
    ''' A new generator is created for each call and disposed once its four bytes are read.
    ''' </summary>
    Private Function RndSecure() As Single
        Dim buffer(3) As Byte
        Using rng As New RNGCryptoServiceProvider()
            rng.GetBytes(buffer)
        End Using
        ' The top 24 bits of a random 32-bit value divided by 2^24 give a value in [0, 1) that a
        ' Single holds exactly, so it never rounds up to 1.0. For example, 16777215 / 16777216 is
        ' about 0.99999994, so Int(RndSecure() * n) always stays in 0..n-1.
        Return CSng((BitConverter.ToUInt32(buffer, 0) >> 8) / 16777216.0)
    End Function
End Module
