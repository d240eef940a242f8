''' <summary>
''' Checks start-up through InitCybinfo against configuration files that the Dossiers base writes
''' into a per-test temporary folder. A valid file must load into the PRM_ globals. Each incomplete
''' file must be refused, after a modal window titled Anomalie that a Dialogue closes. With no file
''' at all, the Configuration form must come up and save the values typed into it, and it must show
''' them again when reopened.
''' </summary>
Public Class DemarrageTests
    Inherits Dossiers

    <Fact>
    Public Sub LeDemarrageLitUneConfigurationValide()
        EcrireConfiguration(Origine, Resultat, "PDFCreator", "CLE")

        Assert.True(InitCybinfo())
        Assert.Equal(Origine, PRM_PATH_O)
        Assert.Equal(Resultat, PRM_PATH_T)
        Assert.Equal("PDFCreator", PRM_IMP_PDF)
        Assert.Equal("CLE", PRM_KEY)
    End Sub

    <Theory>
    <InlineData("ok", "ok", "")>
    <InlineData("", "ok", "PDFCreator")>
    <InlineData("absent", "ok", "PDFCreator")>
    <InlineData("ok", "", "PDFCreator")>
    <InlineData("ok", "absent", "PDFCreator")>
    Public Sub LeDemarrageRefuseUneConfigurationIncomplete(ByVal origine As String, ByVal resultat As String, ByVal imprimante As String)
        ' VB names ignore case, so the parameter origine hides the field and Me.Origine is needed.
        ' "ok" maps to that existing folder in both columns, "absent" maps to a path under Racine
        ' that is never created, and anything else maps to "".
        Dim dossier = Function(cas As String) If(cas = "ok", Me.Origine, If(cas = "absent", Path.Combine(Racine, "absent"), ""))
        EcrireConfiguration(dossier(origine), dossier(resultat), imprimante)
        ' This is created before the call because the refusal window is modal and blocks
        ' InitCybinfo until the timer closes it.
        Dim message As New Dialogue(Sub(fenetre) fenetre.Close())

        Assert.False(InitCybinfo())
        Assert.Equal("Anomalie", message.Titre)
    End Sub

    <Fact>
    Public Sub LePremierDemarrageOuvreLaConfigurationEtEnregistreSesValeurs()
        Dim proposee As String = Nothing
        ' No configuration file was written, so InitCybinfo is expected to open Configuration
        ' modally. The callback records the printer it proposes, fills all four boxes and saves.
        Dim saisie As New Dialogue(Sub(fenetre)
                                       Dim dialogue = DirectCast(fenetre, Configuration)
                                       proposee = dialogue.TextBoxImpPDF.Text
                                       dialogue.TextBoxOrigine.Text = Origine
                                       dialogue.TextBoxResultat.Text = Resultat
                                       dialogue.TextBoxImpPDF.Text = "PDFCreator"
                                       dialogue.TextBoxKey.Text = "CLE"
                                       dialogue.ButtonEnregistrer.PerformClick()
                                   End Sub)

        Assert.True(InitCybinfo())
        Assert.Equal("PDFCreator", proposee)
        Assert.Equal({Origine, Resultat, "PDFCreator", "CLE"}, {PRM_PATH_O, PRM_PATH_T, PRM_IMP_PDF, PRM_KEY})

        ' Disposing the default instance makes My.Forms build a new form. Load therefore runs
        ' again, and the boxes show the saved file rather than the old text.
        Global.TALBETIA.ACTES.My.MyProject.Forms.Configuration.Dispose()
        Dim affiche As String() = Nothing
        Dim relecture As New Dialogue(Sub(fenetre)
                                          Dim dialogue = DirectCast(fenetre, Configuration)
                                          affiche = {dialogue.TextBoxOrigine.Text, dialogue.TextBoxResultat.Text, dialogue.TextBoxImpPDF.Text, dialogue.TextBoxKey.Text}
                                          dialogue.Close()
                                      End Sub)
        Global.TALBETIA.ACTES.My.MyProject.Forms.Configuration.ShowDialog()
        Assert.Equal({Origine, Resultat, "PDFCreator", "CLE"}, affiche)
    End Sub

    <Fact>
    Public Sub UneCleQuiNeCorrespondPasLaisseLaVersionDemo()
        PRM_KEY = ""
        Assert.False(VerifLicence(""))
    End Sub
End Class
