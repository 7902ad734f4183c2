Imports System.IO
Imports Xunit

Public Class StampaTests

    ' Every sheet of the model in print order, each with the values that it prints.
    <Fact>
    Public Sub IniziaStampa_StampaOgniFoglioConISuoiValori()
        Dim Uscita = NuovaCartella()
        Dim Stampa As New clsStampaModelloOrdinario

        Assert.True(Stampa.IniziaStampa(Modelli, "1", ModelloDiProva(), "AZ1"))
        Stampa.StampaDefinitivamente("Modello", Uscita, True)

        Dim Attesi = {"ACME SRL", "3331234567", "VERDI",
                      "4001", "5001", "6001", "7001", "OTTO1", "9001", "10001", "UNDICI1",
                      "4002", "5002", "6002", "DSTCF000000001", "DSTCF000000001", "DSTCF000000001",
                      "DODICI1", "TREDICI1", "BIANCHI"}
        Dim Fogli = Pagine(Path.Combine(Uscita, "Modello.pdf"))
        Assert.Equal(Attesi.Length, Fogli.Length)
        For i = 0 To Attesi.Length - 1
            Assert.Contains(Attesi(i), Fogli(i))
        Next
        ' Sheet 7 marks no box: its flags (vp.32 among them) are all false.
        Assert.DoesNotContain("X", Fogli(6))
        ' Sheet 8 marks boxes 1 and 12 of "100000000001" and none for the empty flag strings.
        Assert.Equal(2, Fogli(7).Count(Function(c) c = "X"c))
        ' Module 2 has no G3 row: its sheet 11 keeps none of module 1's values.
        Assert.DoesNotContain("VENTICINQUE", Fogli(16))
    End Sub
End Class
