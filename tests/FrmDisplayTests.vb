' Every test that opens the dialog stands in this one class, so that xunit runs them one by one.
Public Class FrmDisplayTests

    ' Shows MD with Display, and on each tick of a timer hands the open dialog to Accion
    Private Shared Function Mostrar(ByVal MD As MetaDatosCAPRA, ByVal allowEdit As Boolean, ByVal Accion As Action(Of frmDisplay)) As Boolean
        ' Created before Display is called, the timer ticks while Display is still running; each
        ' tick finds the open dialog in Application.OpenForms and hands it to Accion.
        Using Reloj As New Timer With {.Interval = 100}
            AddHandler Reloj.Tick, Sub()
                Dim Forma = Application.OpenForms.OfType(Of frmDisplay).FirstOrDefault()
                If Forma IsNot Nothing Then Accion(Forma)
            End Sub
            Reloj.Start()
            Return MD.Display(allowEdit)
        End Using
    End Function

    <Fact>
    Public Sub DisplayWithEditStoresWhatOKTakes()
        Dim MD As New MetaDatosCAPRA
        Assert.True(Mostrar(MD, True, Sub(Forma)
            ' Boxes are found by name because the dialog names each one after its field.
            Forma.Controls("Title").Text = "Edited map"
            Forma.Controls("NorthBound").Text = "42.5"
            Forma.AcceptButton.PerformClick()
        End Sub))
        Assert.Equal("Edited map", MD.Title)
        Assert.Equal(42.5, MD.NorthBound)
    End Sub

    <Fact>
    Public Sub DisplayWithoutEditShowsTheRecordReadOnlyAndKeepsIt()
        Dim MD As New MetaDatosCAPRA With {.Title = "Shown map", .SouthBound = 7.5}
        Dim Cajas As List(Of TextBox) = Nothing
        Assert.True(Mostrar(MD, False, Sub(Forma)
            Cajas = Forma.Controls.OfType(Of TextBox).ToList()
            Forma.Controls("Title").Text = "Changed"
            Forma.AcceptButton.PerformClick()
        End Sub))
        ' One text box per public field of MetaDatosCAPRA gives 25.
        Assert.Equal(25, Cajas.Count)
        Assert.All(Cajas, Sub(Caja) Assert.True(Caja.ReadOnly))
        ' CStr formats the Double with the current culture.
        Assert.Equal("7.5", Cajas.Single(Function(Caja) Caja.Name = "SouthBound").Text)
        Assert.Equal("Shown map", MD.Title)
    End Sub

    <Fact>
    Public Sub BoundThatIsNotANumberBringsAMessageAndStoresNothing()
        Dim MD As New MetaDatosCAPRA
        Dim Mensaje, SigueAbierto As Boolean
        ' Cierre acts as the user: it closes the first open form other than the dialog and records
        ' in Mensaje that one appeared.
        Using Cierre As New Timer With {.Interval = 100}
            AddHandler Cierre.Tick, Sub()
                Dim Otro = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) Not TypeOf F Is frmDisplay)
                If Otro IsNot Nothing Then
                    Mensaje = True
                    Otro.Close()
                End If
            End Sub
            Assert.True(Mostrar(MD, True, Sub(Forma)
                Forma.Controls("Title").Text = "Edited map"
                Forma.Controls("NorthBound").Text = "abc"
                ' Started just before the click, Cierre is ticking while the message waits; the
                ' dialog is closed by hand afterwards, since OK left it open.
                Cierre.Start()
                Forma.AcceptButton.PerformClick()
                SigueAbierto = Forma.Visible
                Forma.Close()
            End Sub))
        End Using
        Assert.True(Mensaje)
        Assert.True(SigueAbierto)
        ' The defaults remain, so nothing typed before the failed click was stored.
        Assert.Equal("AME file", MD.Title)
        Assert.Equal(-1.0E+20, MD.NorthBound)
    End Sub

End Class
