''' <summary>
''' Period kinds of GT_WyborDaty. The value is saved as an integer in the registry key "LogOkres"
''' (Form1.3.vb) and restored at start (Form1.5.vb), where 8, 9, 10, values above 12 and values
''' below 0 fall back to 7. The restored value goes to GT_WyborDaty.Init, which accepts only the
''' preset periods, so the presets are 0-7, 11 and 12 and the choices that need a date are 8-10
''' and 13 on. Do not renumber: saved values must keep their meaning.
''' </summary>
Public Enum enumWyborDatyOkresy
    BrakWyboru = -1
    Nieokreslony = 0
    BiezacyDzien = 1
    BiezacyTydzien = 2
    BiezacyMiesiac = 3
    BiezacyKwartal = 4
    BiezacyRok = 5
    Ostatnie7Dni = 6
    Ostatnie30Dni = 7
    DowolnyDzien = 8
    DowolnyMiesiac = 9
    DowolnyOkres = 10
    PoprzedniMiesiac = 11
    Ostatnie60Dni = 12
    DowolnyRok = 13
    OkresDzien = 14
    OkresDzienPouczeniaRabatowego = 15
    OkresDzienPouczeniaOrientacyjny = 16
    OkresDzienPouczeniaDostawy = 17
End Enum
