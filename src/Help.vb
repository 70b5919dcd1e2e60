''' <summary>
''' Assigns Czech hover-help texts to the controls and the list view reached through Hlavni, using
''' that object's single toolTip1 component. One call first clears every existing tooltip, then sets
''' exactly one text per control, so repeated calls always leave the same final set.
''' </summary>
Public Class Help
    ''' <summary>
    ''' The method needs no arguments and keeps no state of its own. All of its effects land on
    ''' Hlavni.toolTip1, so it can be called again at any time to rebuild the help texts.
    ''' </summary>
    Public Sub NastavNapovedu()
        With Hlavni
            ' Clearing first drops texts left on controls that a later version of this list no
            ' longer names. Without it, stale hints would survive a rebuild, since SetToolTip only
            ' replaces the text of the control it is given.
            .toolTip1.RemoveAll()

            ' Chr(13) & Chr(10) is a carriage return plus line feed, which splits the tooltip into
            ' separate lines. The trailing & _ continues the same string expression onto the next
            ' source line.
            .toolTip1.SetToolTip(.TBDBPath, "Zde se zobrazí vybraná cesta do adresáře DropBox nebo ji lze zadat ručně." & Chr(13) & Chr(10) & "Po zadání proběhne kontrola, zda cesta končí DropBox" & _
                Chr(13) & Chr(10) & "Cesta musí směřovat do adresáře s vašimy daty v počítači z úložišti Dropbox")
            .toolTip1.SetToolTip(.BPathSReader, "Umožní vybrat cestu k datům, pro komunikaci se zařízením.")
            .toolTip1.SetToolTip(.BNacteniDat, "Přenese data ze zeřízení (dle zadané cesty)" & Chr(13) & Chr(10) & "Načte data z adresáře Import.")
            .toolTip1.SetToolTip(.BKontrData, "Zkontroluje načtená data, a pokusí se spojit data s kartami dle EAN." & Chr(13) & Chr(10) & "Pokud je to zapnuto v nastavení, založí karty pro nenalezená data.")
            .toolTip1.SetToolTip(.BExpData, "Odešle data do software Pohoda.")
            .toolTip1.SetToolTip(.BKonec, "Ukončí program SmallReader.")
            .toolTip1.SetToolTip(.BNastaveni, "Umožní zadat nastavení pro program SmallReader.")
            .toolTip1.SetToolTip(.BSklad, "Zobrazí detail načtených skladů.")
            .toolTip1.SetToolTip(.BAdresa, "Zobrazí detail načtených adres.")
            .toolTip1.SetToolTip(.BZak, "Zobrazí detail načtených zakázek.")
            .toolTip1.SetToolTip(.LVData, "Zobrazí načtená data.")
            .toolTip1.SetToolTip(.BStred, "Zobrazí detail načtených středisek.")

            '!!!! Nastaveni zpracování !!!
            .toolTip1.SetToolTip(.CBSklad, "Sklad se použije při založení karet nebo pro inventuru. U kontroly EAN dle nastavení.")
            ' This text only describes how CBSkladPrev depends on ChBKontrSkl. Nothing here
            ' enforces that dependency.
            .toolTip1.SetToolTip(.CBSkladPrev, "Sklad se použije jako cílový pro převodku. Musí být zaškrtnuto použít sklad při kontrole.")
            .toolTip1.SetToolTip(.CBAdr, "Adresa k příjemce a výdejce (dle nastavení). K objednávce a při založení karet.")
            .toolTip1.SetToolTip(.CBStred, "Středisko k příjemce, výdejce a objednávce.")
            .toolTip1.SetToolTip(.CBZak, "Zakázka k příjemce, výdejce a objednávce.")
            .toolTip1.SetToolTip(.ChBBezAdr, "Adresa se nedoplní do příjemky a výdejky.")
            .toolTip1.SetToolTip(.ChBKontrSkl, "Při kontrole dle EAN kódu se bude kontrola provádět jen ve zvoleném skladu.")
            ' The claim that the note is not saved is only help text for the user. This method
            ' never reads or stores TBIntNote.
            .toolTip1.SetToolTip(.TBIntNote, "Interní poznámka se přenese do vytvářených dokladů." & Chr(13) & Chr(10) & "Text poznámky se neukládá (po vypnutí programu se smaže)." & _
            Chr(13) & Chr(10) & "Pro doklady = příjemka, výdejka, objednávka.")

            .toolTip1.SetToolTip(.ChBAutoservis, "V přenosu dat servisu zohlední variantu pro autoservis.")
            .toolTip1.SetToolTip(.ChBAutomat, "Automaticky načte data a odešle je do Pohody - vše na jeden klik.")
            .toolTip1.SetToolTip(.BObnova, "Umožní obnovit soubor z archivu - přesune ho do adresáře import." & Chr(13) & Chr(10) & "Soubor v archivu bude zachován.")
            .toolTip1.SetToolTip(.BNaslouchat, "Zapne režim automatického sledování zadaného úložiště (např. adresář DropBox)." & Chr(13) & Chr(10) & "V případě, že nalezne soubor, provede zpracování v automatickém režimu a pokračuje ve sledování.")
            .toolTip1.SetToolTip(.ChBArchiv, "Po zpracování přesune vyčtená data do archivu." & Chr(13) & Chr(10) & "Pokud data nepřesunete, budou načítána opakovaně.")
            .toolTip1.SetToolTip(.ChBZalozKarty, "Založí karty pro čárové kódy, které nejsou v seznamu zásob." & Chr(13) & Chr(10) & "Jako název bude použit EAN.")

            .toolTip1.SetToolTip(.TBCenSkp, "Cenová skupina musí být být zadána a musí se přesně shodovat s názvem v software Pohoda.")
            ' Each control appears exactly once in this method, so no SetToolTip call overrides an
            ' earlier one.
            .toolTip1.SetToolTip(.ChBZpracZarPostupne, "Umožní zpracovávat soubbory ze zadaného úložiště postupně (vybrat si z nabídky)," & Chr(13) & Chr(10) & " v opačném případě budou načteny všechny nalezené soubory.")

        End With
    End Sub
End Class
