''' <summary>
''' On load, the form asks for a semicolon-separated file, skips its first line, and adds one list
''' row per remaining line from fields 1, 2, 13 and 14. A timer then handles one row per tick, using
''' the shared G_indice and G_max as cursor and count. For each row it checks the reference, calls
''' Gene_Image_AR, gets a PDF_ file into PRM_PATH_W (through Gene_PDF or by copying an existing
''' PDF), and layers it with the IAR_ file using pdftk. Each tick turns the timer off first and back
''' on only when its row is finished, so rows run strictly in order.
''' </summary>
Public Class Travail

    Private Sub Travail_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Stops any further ticks from touching the list after the form is gone.
        Timer1.Enabled = False

    End Sub

    Private Sub Travail_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim wligne As String
        Dim wObjet As String
        Dim wAR_Ref As String
        Dim AR_Rec As String
        Dim wStatut As String
        Dim wref As String
        Dim wbuf As String
        Dim Indice As Int16 = 0

        ListView1.Items.Clear()


        OpenFileDialog1.ShowDialog()

        ' If FileName still equals "OpenFileDialog1", no file was chosen: nothing is loaded and
        ' the timer never starts.
        wbuf = OpenFileDialog1.FileName

        'vérification du nom du fichier sélectionné sur la feuille (modification de texte)
        '-------------------------- 290806
        If wbuf = "OpenFileDialog1" Then
        Else

            'début du traitement


            Dim sr As IO.StreamReader
            sr = New IO.StreamReader(wbuf)
            wligne = sr.ReadLine()
            ' The first ReadLine discards a header line, so a file with a single line produces no
            ' rows.
            wligne = sr.ReadLine()

            Do While Not wligne Is Nothing
                ' With a separator added at the end, every field, the last one included, is
                ' followed by a separator before Champ splits it.
                wligne = wligne & ";"
                wref = Champ(wligne, 1, ";")
                wObjet = Champ(wligne, 2, ";")
                wAR_Ref = Champ(wligne, 13, ";")
                AR_Rec = Champ(wligne, 14, ";")

                'set intitule object
                Dim itm As ListViewItem
                wStatut = "-"
                itm = ListView1.Items.Add(wref)

                itm.SubItems.Add(wObjet)
                itm.SubItems.Add(wAR_Ref)
                itm.SubItems.Add(AR_Rec)

                If wStatut <> "-" Then
                    itm.SubItems.Add("AR impossible : " & wStatut)
                    ListView1.Items.Item(Indice).ForeColor = Color.Red
                Else

                    ' Creates SubItems(4), the status column that Timer1_Tick writes into; without
                    ' it that index would not exist.
                    itm.SubItems.Add("")

                End If


                wligne = sr.ReadLine
                ' Indice is an Int16, so a file with more than 32767 data rows overflows it.
                Indice = Indice + 1
            Loop
            sr.Close()

            ' For example, 3 rows give G_max = 3: ticks handle rows 0, 1 and 2, and the fourth
            ' tick shows the end message. With 0 rows, the message appears on the first tick.
            G_max = Indice
            G_indice = 0

            Timer1.Enabled = True

        End If

    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim Commande As String

        ' Turned off first, so no new tick can start while this row is still running, including
        ' during the wait for pdftk.
        Timer1.Enabled = False

        If G_indice = G_max Then
            MsgBox("Génération des tampons terminée", vbInformation, "Traitement terminé")
            Exit Sub
        End If
        ListView1.Items.Item(G_indice).ForeColor = Color.Gray
        ListView1.Items.Item(G_indice).SubItems(4).Text = "Traitement en cours ..."

        'la référence sert de nom de fichier : elle doit en être un valide
        If Not NomFichierValide(ListView1.Items.Item(G_indice).Text) Then
            ' Invalid rows are marked red and skipped, and the timer is restarted for the next
            ' row.
            ListView1.Items.Item(G_indice).SubItems(4).Text = "tampon impossible"
            ListView1.Items.Item(G_indice).ForeColor = Color.Red
            G_indice = G_indice + 1
            Timer1.Enabled = True
            Exit Sub
        End If

        ' definition des fichiers (ORI,TAMPON,TAMPONNE)
        Dim wOri As Object
        Dim wTampon As Object
        Dim wTamponne As Object

        'gestion des différents cas possibles.
        wOri = PRM_PATH_O & IO.Path.DirectorySeparatorChar & ListView1.Items.Item(G_indice).Text & ".doc"
        wTampon = PRM_PATH_T & IO.Path.DirectorySeparatorChar & ListView1.Items.Item(G_indice).Text & ".doc"
        ' fichier sous cette forme de .doc au tampon
        wTamponne = PRM_PATH_T & IO.Path.DirectorySeparatorChar & ListView1.Items.Item(G_indice).Text & ".pdf"
        ' fichier déjà sous cette forme en retour
        Dim tampon As String
        Dim retour


        tampon = "OK"
        ' Passes the reference and columns 2 and 3 (fields 13 and 14 of the line).
        retour = Gene_Image_AR(ListView1.Items.Item(G_indice).Text, ListView1.Items.Item(G_indice).SubItems(2).Text, ListView1.Items.Item(G_indice).SubItems(3).Text)

        If System.IO.File.Exists(wOri) Then
            'or le transfert ne se fait que si OK.
            Dim Transfert

            Transfert = Gene_PDF(ListView1.Items.Item(G_indice).Text, PRM_PATH_O, ".doc", "PDF_")

        Else

            'gestion des différents cas possibles.


            If System.IO.File.Exists(wTamponne) Then
                'or le transfert ne se fait que si OK.
                System.IO.File.Copy(wTamponne, PRM_PATH_W & IO.Path.DirectorySeparatorChar & "PDF_" & ListView1.Items.Item(G_indice).Text & ".pdf", True)
            End If

        End If

        'fusion des fichiers 
        If System.IO.File.Exists(PRM_PATH_W & IO.Path.DirectorySeparatorChar & "PDF_" & ListView1.Items.Item(G_indice).Text & ".pdf") And System.IO.File.Exists(PRM_PATH_W & IO.Path.DirectorySeparatorChar & "IAR_" & ListView1.Items.Item(G_indice).Text & ".pdf") Then
            ' The old output is deleted first, so the existence check below shows only what this
            ' run of pdftk produced.
            DeleteFichier(PRM_PATH_T & IO.Path.DirectorySeparatorChar & ListView1.Items.Item(G_indice).Text & ".pdf")

            Commande = "pdftk """ & PRM_PATH_W & IO.Path.DirectorySeparatorChar & "PDF_" & ListView1.Items.Item(G_indice).Text & ".pdf"" background """ & PRM_PATH_W & IO.Path.DirectorySeparatorChar & "IAR_" & ListView1.Items.Item(G_indice).Text & ".pdf"" output """ & PRM_PATH_T & IO.Path.DirectorySeparatorChar & ListView1.Items.Item(G_indice).Text & ".pdf"" "

            ' Waiting until pdftk ends lets the result be checked right after.
            ShellAndWaitNoRef(Commande, 0, True)

        End If


        'affichage du résultat du tampon
        If System.IO.File.Exists(PRM_PATH_T & IO.Path.DirectorySeparatorChar & ListView1.Items.Item(G_indice).Text & ".pdf") Then

            ' Success depends only on the output PDF existing.
            ListView1.Items.Item(G_indice).SubItems(4).Text = "tampon réussi"
            ListView1.Items.Item(G_indice).ForeColor = Color.Green

        Else

            ListView1.Items.Item(G_indice).SubItems(4).Text = "tampon impossible"
            ListView1.Items.Item(G_indice).ForeColor = Color.Red
        End If

        G_indice = G_indice + 1
        Timer1.Enabled = True
    End Sub

    Private Function NomFichierValide(ByVal nom As String) As Boolean
        ' Returns True when no invalid file-name character appears; an empty string also passes.
        Return nom.IndexOfAny(IO.Path.GetInvalidFileNameChars()) < 0
    End Function
End Class
