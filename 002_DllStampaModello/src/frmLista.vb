''' <summary>
''' Keeps the list of the temporary pages: the file name, then its position ("000", "001" ...).
''' </summary>
Public Class frmLista
    Inherits Form

    Friend lstvLista As New ListView

    Public Sub New()
        lstvLista.View = View.Details
        lstvLista.Columns.Add("File", 400)
        lstvLista.Columns.Add("Posizione", 80)
        lstvLista.Dock = DockStyle.Fill
        Controls.Add(lstvLista)
    End Sub

    ''' <summary>
    ''' Puts the items in page order, by their position.
    ''' </summary>
    Public Sub OrdinaLista()
        Dim Elementi(lstvLista.Items.Count - 1) As ListViewItem
        lstvLista.Items.CopyTo(Elementi, 0)
        Array.Sort(Elementi, Function(A, B) String.CompareOrdinal(A.SubItems(1).Text, B.SubItems(1).Text))
        lstvLista.Items.Clear()
        lstvLista.Items.AddRange(Elementi)
    End Sub
End Class
