''' <summary>
''' Shows and edits the four settings kept in the XML file at FicXML. Load fills the text boxes from
''' that file, and the save button rewrites the whole file from the boxes and then closes the form.
''' </summary>
Public Class Configuration

    Private Sub Configuration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' XElement.Load throws if the file at FicXML is missing or malformed. An element that is
        ' absent gives Nothing through .Value, which shows as an empty box.
        Dim xml As XElement = XElement.Load(FicXML)
        TextBoxOrigine.Text = xml.<REPERTOIRES>.<ORIGINE>.Value
        TextBoxResultat.Text = xml.<REPERTOIRES>.<RESULTAT>.Value
        TextBoxImpPDF.Text = xml.<IMPPDF>.Value
        TextBoxKey.Text = xml.<KEY>.Value

    End Sub

    Private Sub ButtonEnregistrer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEnregistrer.Click

        ' Every element is written, even empty, because InitCybinfo reads each one.
        Dim xml As XElement = <TALBETIA>
                                  <REPERTOIRES>
                                      <ORIGINE><%= TextBoxOrigine.Text %></ORIGINE>
                                      <RESULTAT><%= TextBoxResultat.Text %></RESULTAT>
                                  </REPERTOIRES>
                                  <IMPPDF><%= TextBoxImpPDF.Text %></IMPPDF>
                                  <KEY><%= TextBoxKey.Text %></KEY>
                              </TALBETIA>
        ' This overwrites the file in full, so any other element a hand-edited file held is lost.
        xml.Save(FicXML)
        Me.Close()

    End Sub
End Class
