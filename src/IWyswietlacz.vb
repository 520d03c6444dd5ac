''' <summary>
''' Display contract: show an item's name, unit, price, value, quantity and document total, or
''' change.
''' </summary>
Public Interface IWyswietlacz
    Sub WyswietlTowar(ByVal NazwaTowaru As String, ByVal jednostka As String, ByVal cena As Double, ByVal wartosc As Double, ByVal ilosc As Double, ByVal dokRazem As Double)
    Sub WyswietlReszte(ByVal Reszta As Double, ByVal wartosc As Double)
End Interface
