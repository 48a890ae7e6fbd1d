Public Enum enumWyborDatyOkresy
    BrakWyboru
    Nieokreslony
    BiezacyDzien
    BiezacyTydzien
    BiezacyMiesiac
    PoprzedniMiesiac
    BiezacyKwartal
    BiezacyRok
    Ostatnie7Dni
    Ostatnie30Dni
    Ostatnie60Dni
    DowolnyDzien
    DowolnyMiesiac
    DowolnyRok
    DowolnyOkres
    OkresDzien
    OkresDzienPouczeniaRabatowego
    OkresDzienPouczeniaOrientacyjny
    OkresDzienPouczeniaDostawy
End Enum
