<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Answers, from a timer of the test, the first modal window that the code under test opens.
Friend Class Dialogue
    ''' <summary>
    ''' A Windows Forms timer ticks through the UI thread's message loop. It therefore still fires
    ''' while a modal window pumps messages and holds up the code under test.
    ''' </summary>
    Private WithEvents Minuteur As New Timer With {.Interval = 200}
    Private ReadOnly Reponse As Action(Of Form)
    Public Titre As String

    Public Sub New(ByVal action As Action(Of Form))
        Reponse = action
        Minuteur.Start()
    End Sub

    Private Sub Minuteur_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Minuteur.Tick
        For Each fenetre As Form In Application.OpenForms
            If fenetre.Modal Then
                ' The timer is stopped first, so each Dialogue answers a single window and never
                ' re-enters if its callback opens another modal window.
                Minuteur.Stop()
                Titre = fenetre.Text
                Reponse(fenetre)
                Exit Sub
            End If
        Next
    End Sub
End Class

' Temporary folders of origin and result, and a configuration.xml of the test's own.
Public MustInherit Class Dossiers
    Implements IDisposable

    ''' <summary>
    ''' Each test object gets its own random tree under the temp folder, and Dispose deletes that
    ''' tree.
    ''' </summary>
    Protected ReadOnly Racine As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Protected ReadOnly Origine As String = Path.Combine(Racine, "origine")
    Protected ReadOnly Resultat As String = Path.Combine(Racine, "resultat")

    Protected Sub New()
        Directory.CreateDirectory(Origine)
        Directory.CreateDirectory(Resultat)
        ' FicXML is shared state, so tests running at once would overwrite each other's path. Test
        ' parallelization is disabled for the whole assembly.
        FicXML = Path.Combine(Racine, "configuration.xml")
    End Sub

    Protected Sub EcrireConfiguration(ByVal origine As String, ByVal resultat As String, ByVal imprimante As String, Optional ByVal cle As String = "")
        ' Values are inserted without XML escaping, so they must not contain characters such as <
        ' or &.
        File.WriteAllText(FicXML, "<TALBETIA><REPERTOIRES><ORIGINE>" & origine & "</ORIGINE><RESULTAT>" & resultat &
                          "</RESULTAT></REPERTOIRES><IMPPDF>" & imprimante & "</IMPPDF><KEY>" & cle & "</KEY></TALBETIA>")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form list is copied first because closing a form changes OpenForms while it is being
        ' enumerated.
        For Each fenetre As Form In Application.OpenForms.Cast(Of Form).ToArray()
            fenetre.Close()
        Next
        Directory.Delete(Racine, True)
    End Sub
End Class
