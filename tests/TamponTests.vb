Imports System.Drawing

Public Class TamponTests
    Inherits Dossiers

    ''' <summary>
    ''' The header has fourteen columns. The tests expect the list to skip this header row and to
    ''' show REF, OBJET, AR and RECU, which are columns 1, 2, 13 and 14.
    ''' </summary>
    Private Const ENTETE As String = "REF;OBJET;3;4;5;6;7;8;9;10;11;12;AR;RECU"

    ''' <summary>
    ''' Each test gets a valid configuration, and InitCybinfo sets the path and printer globals. Its
    ''' result is not checked here.
    ''' </summary>
    Public Sub New()
        EcrireConfiguration(Origine, Resultat, "PDFCreator")
        InitCybinfo()
    End Sub

    ' Shows the Travail window as the start does, and answers its file dialog with the list.
    Private Function OuvrirListe(ByVal ParamArray lignes As String()) As Travail
        Dim liste As String = Path.Combine(Racine, "liste.csv")
        File.WriteAllLines(liste, {ENTETE}.Concat(lignes))
        ' This is made before Show, because Travail is expected to open its file dialog modally
        ' while showing. The timer types the list path into the focused box and presses the accept
        ' button.
        Dim choix As New Dialogue(Sub(fenetre)
                                      fenetre.ActiveControl.Text = liste
                                      CType(fenetre.AcceptButton, Button).PerformClick()
                                  End Sub)
        Dim Travail = Global.TALBETIA.ACTES.My.MyProject.Forms.Travail
        Travail.Show()
        Return Travail
    End Function

    Private Shared Function Colonnes(ByVal acte As ListViewItem) As String()
        Return acte.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(colonne) colonne.Text).ToArray()
    End Function

    <Fact>
    Public Sub LeBandeauDevientUnPDFParLImprimante()
        Assert.Equal("OK", Gene_Image_AR("B1", "AR-034-1", "12/03/2026"))
        Assert.True(File.Exists(Path.Combine(PRM_PATH_W, "IAR_B1.pdf")))
        Using image As New Bitmap(Path.Combine(PRM_PATH_W, "B1.TALBETIA"))
            Assert.True(image.GetPixel(380, 40).GetBrightness() > 0.8, "fond du bandeau blanc")
        End Using

        ' The PDFCreator stub writes nothing unless its printer is named PDFCreator. Any other
        ' name is therefore expected to give no PDF and this error.
        PRM_IMP_PDF = "Autre imprimante"
        Assert.Equal("Impossible de creer l'AR (PDF)", Gene_Image_AR("B2", "AR-034-2", "12/03/2026"))
    End Sub

    <Fact>
    Public Sub LaListeDesActesSeCharge()
        Dim Travail = OuvrirListe("A1;Budget;3;4;5;6;7;8;9;10;11;12;AR-1;12/03/2026", "A2;Arrêté;3;4;5;6;7;8;9;10;11;12;AR-2;13/03/2026")
        Travail.Timer1.Enabled = False

        ' For A1, the expected row is A1, Budget, AR-1, 12/03/2026, and then an empty fifth
        ' column. That column later holds the stamp state read as SubItems(4).
        Assert.Equal({"A1", "Budget", "AR-1", "12/03/2026", ""}, Colonnes(Travail.ListView1.Items(0)))
        Assert.Equal({"A2", "Arrêté", "AR-2", "13/03/2026", ""}, Colonnes(Travail.ListView1.Items(1)))
        Assert.Equal(2, Travail.ListView1.Items.Count)
        Travail.Close()

        ' On the second opening the file dialog is cancelled, so the list must stay empty and
        ' Timer1 must stay off. A closed modeless form is disposed, so My.Forms returns a new
        ' Travail.
        Dim abandon As New Dialogue(Sub(fenetre) fenetre.Close())
        Travail = Global.TALBETIA.ACTES.My.MyProject.Forms.Travail
        Travail.Show()
        Assert.Equal(0, Travail.ListView1.Items.Count)
        Assert.False(Travail.Timer1.Enabled)
    End Sub

    <Fact>
    Public Sub ChaqueActeEstTamponneOuSignaleImpossible()
        File.WriteAllText(Path.Combine(Origine, "A1.doc"), "acte A1")
        ' An unstamped PDF already in RESULTAT, printed as the program prints an act.
        File.WriteAllText(Path.Combine(Racine, "A4.doc"), "acte A4")
        ' Through the stub, a .doc prints as a one-page PDF that holds its file name, so this file
        ' carries the text "A4.doc" that is checked at the end.
        Gene_PDF("A4", Racine, ".doc", "PDF_")
        Dim imprime As String = Path.Combine(PRM_PATH_W, "PDF_A4.pdf")
        Dim retenu As String = Path.Combine(Resultat, "A4.pdf")
        File.Move(imprime, retenu)
        ' Another process still holds RESULTAT/A4.pdf (made undeletable) until shortly after its turn comes.
        Process.Start("chattr", "+i " & retenu).WaitForExit()
        Dim limite As Date = Now.AddMinutes(1)
        Dim liberation = Threading.Tasks.Task.Run(Sub()
                                                      ' PDF_A4.pdf was moved away, so when it appears
                                                      ' again A4 is being printed. The flag is lifted 100
                                                      ' ms after that.
                                                      While Not File.Exists(imprime) AndAlso Now < limite
                                                          Threading.Thread.Sleep(10)
                                                      End While
                                                      Threading.Thread.Sleep(100)
                                                      Process.Start("chattr", "-i " & retenu).WaitForExit()
                                                  End Sub)

        Dim Travail = OuvrirListe("A1;Budget;3;4;5;6;7;8;9;10;11;12;AR-1;12/03/2026", "A2;Absent;3;4;5;6;7;8;9;10;11;12;AR-2;13/03/2026",
                                  "A/3;Invalide;3;4;5;6;7;8;9;10;11;12;AR-3;14/03/2026", "A4;Déjà PDF;3;4;5;6;7;8;9;10;11;12;AR-4;15/03/2026")
        Dim fin As New Dialogue(Sub(fenetre) fenetre.Close())
        ' DoEvents lets Travail's timers and the Dialogue timer run on this thread. The loop ends
        ' once a window has been answered or the minute is up.
        While fin.Titre Is Nothing AndAlso Now < limite
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' This makes sure the immutable flag is gone before Dispose deletes Racine, which would
        ' otherwise fail on that file.
        liberation.Wait()

        Assert.Equal("Traitement terminé", fin.Titre)
        Dim etats = Travail.ListView1.Items.Cast(Of ListViewItem).Select(Function(acte) acte.SubItems(4).Text)
        ' A2 has no .doc in Origine and A/3 contains a slash, so both are expected to be
        ' impossible. A4 must succeed once its lock is released.
        Assert.Equal({"tampon réussi", "tampon impossible", "tampon impossible", "tampon réussi"}, etats)
        Assert.Equal(Color.Green, Travail.ListView1.Items(0).ForeColor)
        Assert.Equal(Color.Red, Travail.ListView1.Items(1).ForeColor)
        For Each acte In {"A1", "A4"}
            ' pdftk laid the banner's image under the act's page.
            Dim tamponne As String = File.ReadAllText(Path.Combine(Resultat, acte & ".pdf"), System.Text.Encoding.GetEncoding(28591))
            Assert.Contains("/DCTDecode", tamponne)
            Assert.Contains(acte & ".doc", tamponne)
        Next
    End Sub
End Class
