Partial Public Class frmVerkkotiliote
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the list of copy methods in cboKopiointitapa from the bank and online banking
    ''' format currently shown. It runs only when the format selection changes. Picking a different
    ''' bank in cboPankki alone does not run it, so the list keeps the methods of the earlier pair
    ''' until a format is picked again.
    ''' </summary>
    Private Sub cboVerkkopankkimuoto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboVerkkopankkimuoto.SelectedIndexChanged

        ' Both levels match on the displayed Text, not on SelectedIndex or the item objects. Each
        ' Case label therefore has to equal the item text in cboPankki or cboVerkkopankkimuoto
        ' exactly, with string comparison following the file's Option Compare setting. A bank text
        ' that matches no Case here leaves cboKopiointitapa unchanged, keeping its old text and
        ' items.
        Select Case cboPankki.Text

            Case "Aktia"
                ' Each bank branch blanks the method text and empties the items before adding new
                ' ones, so a method from the previous pair is neither shown nor selectable. Every
                ' branch repeats these two lines. A new bank branch needs them too, or Items.Add
                ' would append its methods to the old list.
                Me.cboKopiointitapa.Text = ""
                ' Clearing the items leaves no entry selected, and the Add calls that follow
                ' select nothing either. So after any matched bank branch the method box stays
                ' blank until the user picks an entry, even when the new list has just one item.
                cboKopiointitapa.Items.Clear()

                ' When the format text matches none of the inner Cases, such as an empty text, the
                ' method list stays empty because it was already cleared above.
                Select Case cboVerkkopankkimuoto.Text

                    ' Inner labels count only under their own bank, so the same format text can
                    ' give different lists. Yritysverkkopankki gives four methods here, two in the
                    ' next branch and seven further down. For example, with this bank and this
                    ' format, the text is blanked, the items are cleared and these four texts are
                    ' added in order, with none selected.
                    Case "Yritysverkkopankki"
                        ' Items are added as plain strings in display order, and the chosen one is
                        ' read back as this same text. The same method text appears under several
                        ' banks and formats, so the text alone does not tell which bank or format
                        ' it was offered for.
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        cboKopiointitapa.Items.Add("html-muotoinen verkkotiliote maalaamalla")
                        cboKopiointitapa.Items.Add("pdf-muotoinen verkkotiliote maalaamalla")
                        cboKopiointitapa.Items.Add("tiliote/kontoutdrag pdf")

                    ' Of these three texts, only the first is also offered by other branches; the
                    ' other two appear for this bank and format alone.
                    Case "Verkkopankki"
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        cboKopiointitapa.Items.Add("etsi tilitapahtumat, maalaamalla")
                        cboKopiointitapa.Items.Add("tiliote tekstitiedostona")


                End Select

            ' This branch accepts one format only. Verkkopankki, which the branch above accepts,
            ' matches no inner Case here, so picking it leaves the freshly cleared list empty.
            Case "OmaSp"
                ' Me.cboKopiointitapa and the bare cboKopiointitapa name the same form field, so
                ' mixing the two styles changes nothing in behaviour.
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    Case "Yritysverkkopankki"
                        ' Both texts also appear in the first branch's Yritysverkkopankki list, so
                        ' this format offers a subset of that list with the same wording.
                        cboKopiointitapa.Items.Add("html-muotoinen verkkotiliote maalaamalla")
                        cboKopiointitapa.Items.Add("pdf-muotoinen verkkotiliote maalaamalla")

                End Select

            Case "Danske Bank"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' At thirteen entries this is the longest list of its bank. Variants of one
                    ' method are told apart only by a suffix after a comma, such as selaintyyppi 2
                    ' or tyyppi K. The text without a suffix is a separate entry of its own, not a
                    ' default for the others.
                    Case "Business Online"
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 2")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 3")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 4")
                        cboKopiointitapa.Items.Add("tilitapahtumat tiedostoon csv, tyyppi 2")
                        cboKopiointitapa.Items.Add("tilitapahtumat tiedostoon csv")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi K")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi K2")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi 2")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi 3")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi 4")
                        cboKopiointitapa.Items.Add("tulosta taulukkoon csv")

                    Case "Henkilöasiakkaan verkkopankki"
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla")
                        ' The version number is only part of the label text. Nothing in this
                        ' method checks which browser is in use.
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, Firefox 52.0")

                End Select

            Case "Handelsbanken"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    Case "Yritysverkkopankki"
                        cboKopiointitapa.Items.Add("tilitapahtumat tiedostoon")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        ' This format offers selaintyyppi 1 as its own entry. The personal format
                        ' below has no such entry and goes from the unsuffixed text straight to
                        ' selaintyyppi 2.
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 1")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 2")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 3")
                        cboKopiointitapa.Items.Add("pdf-muotoinen verkkotiliote maalaamalla")
                        cboKopiointitapa.Items.Add("html-muotoinen verkkotiliote maalaamalla")

                    ' Compared with the business list above, this one drops selaintyyppi 1 and the
                    ' html method, so it has five entries instead of seven. It also appears under
                    ' two other banks with lists of two and three entries.
                    Case "Henkilöasiakkaan verkkopankki"
                        cboKopiointitapa.Items.Add("tilitapahtumat tiedostoon")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 2")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 3")
                        cboKopiointitapa.Items.Add("pdf-muotoinen verkkotiliote maalaamalla")

                End Select

            ' This bank has four formats, more than any other branch here. A format text accepted
            ' by another bank, such as Verkkopankki, matches none of them and leaves the list
            ' empty.
            Case "Nordea"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' Here tyyppi 2 is added before the unsuffixed entry, so the suffixed variant
                    ' appears first in the list, unlike most branches.
                    Case "Yrityksen Classic-verkkopankki"
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, tyyppi 2")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        cboKopiointitapa.Items.Add("html-muotoinen verkkotiliote maalaamalla")
                        ' The html variants carry up to two qualifiers in one text: a format
                        ' number and a browser. Each combination is its own literal entry, so a
                        ' new combination needs its own Add line.
                        cboKopiointitapa.Items.Add("html-verkkotiliote maalaamalla, selain IE")
                        cboKopiointitapa.Items.Add("html-verkkotiliote maalaamalla, muoto 2")
                        cboKopiointitapa.Items.Add("html-verkkotiliote maalaamalla, muoto 2, selain IE")
                        cboKopiointitapa.Items.Add("html-verkkotiliote maalaamalla, muoto 2, selain Firefox")
                        cboKopiointitapa.Items.Add("tekstimuotoinen verkkotiliote")
                        cboKopiointitapa.Items.Add("pdf-muotoinen verkkotiliote maalaamalla")

                    ' Select Case compares the whole string literally, with no pattern matching,
                    ' so the parenthesised part of this label must also match the format item text
                    ' exactly.
                    Case "Yrityksen verkkopankki (Corporate Netbank)"
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 2")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 3")
                        cboKopiointitapa.Items.Add("html-muotoinen verkkotiliote maalaamalla")
                        cboKopiointitapa.Items.Add("html-verkkotiliote maalaamalla, selain IE")
                        cboKopiointitapa.Items.Add("html-verkkotiliote maalaamalla, selain Firefox")
                        cboKopiointitapa.Items.Add("tekstimuotoinen verkkotiliote")
                        cboKopiointitapa.Items.Add("tapahtumat csv")

                    Case "Henkilöasiakkaan verkkopankki"
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        cboKopiointitapa.Items.Add("tapahtumaluettelo ajalta txt")
                        cboKopiointitapa.Items.Add("pdf-muotoinen verkkotiliote maalaamalla")

                    ' Because Select Case needs the whole text to match, this branch does not
                    ' catch the longer format label that ends in Card. That label is handled only
                    ' under a card branch further down.
                    Case "Nordea Business"
                        ' This text differs from the single BankNorwegian method text only in
                        ' letter case, so any comparison that ignores case treats the two as one
                        ' text.
                        cboKopiointitapa.Items.Add("Tapahtumat")

                End Select

            Case "BankNorwegian"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' The format key here is all lower case, unlike most labels. Under
                    ' case-sensitive comparison, a capitalised item in the format combo would not
                    ' reach this branch.
                    Case "luottokortti"
                        cboKopiointitapa.Items.Add("tapahtumat")

                End Select

            Case "S-Pankki"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' The first two texts begin with a prefix that no other method text uses. They
                    ' are offered for this bank and format only.
                    Case "Yritysten verkkopankki"
                        cboKopiointitapa.Items.Add("LähiTapiola verkkotiliote pdf maalaamalla")
                        cboKopiointitapa.Items.Add("LähiTapiola päivätyypin pdf-verkkotiliote maalaamalla")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla")

                    ' This format text is shared with the first branch, where it yields three
                    ' methods. Here it yields four, and only the first of them also appears there.
                    Case "Verkkopankki"
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi 2")
                        cboKopiointitapa.Items.Add("VISA pdf-laskun tapahtumat maalaamalla")

                End Select

            ' This bank has three formats. Under Tulostettu asiakkaalla the two methods share no
            ' text with the two online formats.
            Case "OP"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' At twenty entries this is the longest list in the method. As a worked
                    ' example, the unsuffixed verkkotiliote pdf maalaamalla is added thirteenth,
                    ' at zero-based index 12. It comes after the csv entries and the tyyppi
                    ' variants D, D2, F, K and 0, and before tyyppi 2, 4, 5 and 6.
                    Case "Yrityksen OP-verkkopalvelu"
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 2")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 3")
                        cboKopiointitapa.Items.Add("tilitapahtumat csv")
                        cboKopiointitapa.Items.Add("verkkotiliote csv")
                        cboKopiointitapa.Items.Add("verkkotiliote csv, muoto 2")
                        cboKopiointitapa.Items.Add("verkkotiliote csv sis. maksupalvelu")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi D")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi D2")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi F")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi K")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi 0")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi 2")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi 4")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi 5")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi 6")
                        cboKopiointitapa.Items.Add("tiliote Kultalinkistä maalaamalla, sis. maksupalvelu")
                        cboKopiointitapa.Items.Add("tiliote Kultalinkistä maalaamalla")
                        cboKopiointitapa.Items.Add("tapahtumat Kultalinkistä, tab-eroteltu")

                    ' The personal format adds tyyppi 3, which the business format above lacks. It
                    ' omits the other tyyppi variants, the csv variants beyond plain verkkotiliote
                    ' csv, and the three entries that close that list.
                    Case "OP-verkkopalvelu"
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla, selaintyyppi 2")
                        cboKopiointitapa.Items.Add("verkkotiliote csv")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi 2")
                        cboKopiointitapa.Items.Add("verkkotiliote pdf maalaamalla, tyyppi 3")


                    ' Both method texts start with Yritystili, a word no other branch uses, so
                    ' they cannot be confused with an online-banking method text.
                    Case "Tulostettu asiakkaalla"
                        cboKopiointitapa.Items.Add("Yritystili")
                        cboKopiointitapa.Items.Add("Yritystili NETS tapahtumat eritellen")

                End Select

            Case "POP"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' These are the same html and pdf texts as the earlier business formats, plus
                    ' the painted-transactions entry. Here that entry is placed last instead of
                    ' first.
                    Case "Yritysverkkopalvelu"
                        cboKopiointitapa.Items.Add("html-muotoinen verkkotiliote maalaamalla")
                        cboKopiointitapa.Items.Add("pdf-muotoinen verkkotiliote maalaamalla")
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")

                End Select

            Case "Ålandsbanken"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' Only the pdf method has a second variant here. It is written with a bare
                    ' trailing 2 and no comma or tyyppi word, so it does not follow the suffix
                    ' pattern used in other lists.
                    Case "Internetkonttori"
                        cboKopiointitapa.Items.Add("tilitapahtumat maalaamalla")
                        cboKopiointitapa.Items.Add("pdf-muotoinen verkkotiliote maalaamalla")
                        cboKopiointitapa.Items.Add("pdf-muotoinen verkkotiliote maalaamalla 2")

                End Select

            ' For this and several single-source entries below, the format label repeats the bank
            ' label, as with Amex, Eurocard, PayPal, Finvoice, TITO, palkka.fi, Ropo, Ecom and
            ' TransferWise. The format combo must still offer that exact text, or the method list
            ' stays empty.
            Case "XML-tiliote"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    Case "camt.053"
                        ' The method text equals the format text, so the chosen method here
                        ' carries the same string as the format selection.
                        cboKopiointitapa.Items.Add("camt.053")

                End Select

            Case "Amex"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    Case "Amex"
                        cboKopiointitapa.Items.Add("korttitapahtumat csv")

                End Select

            Case "Eurocard"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' Of the five entries, only the first two are also offered elsewhere. The
                    ' first text matches the single method of the card branch above. The three
                    ' e-laskun entries differ only in their parenthesised label, which is part of
                    ' the literal.
                    Case "Eurocard"
                        cboKopiointitapa.Items.Add("korttitapahtumat csv")
                        cboKopiointitapa.Items.Add("korttitapahtumat csv, muoto 2")
                        cboKopiointitapa.Items.Add("e-laskun visualisoinnin tapahtumarivit maalattuna (IE, Aktia)")
                        cboKopiointitapa.Items.Add("e-laskun visualisoinnin tapahtumarivit maalattuna (Chrome, Aktia)")
                        cboKopiointitapa.Items.Add("e-laskun visualisoinnin tapahtumarivit maalattuna (Tapa 3)")

                End Select

            Case "Mastercard"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' The first format repeats the branch label. The second names a card product
                    ' instead, and its two korttilasku entries differ only by the malli 2 suffix.
                    Case "Mastercard"
                        cboKopiointitapa.Items.Add("lasku txt")

                    Case "Nordea Business Card"
                        cboKopiointitapa.Items.Add("korttilasku maalaamalla")
                        cboKopiointitapa.Items.Add("korttilasku maalaamalla, malli 2")

                End Select

            Case "PayPal"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' The three csv variants differ only by their tyyppi suffix, with the
                    ' unsuffixed one listed first.
                    Case "PayPal"
                        cboKopiointitapa.Items.Add("tapahtumat csv")
                        cboKopiointitapa.Items.Add("tapahtumat csv, tyyppi 2")
                        cboKopiointitapa.Items.Add("tapahtumat csv, tyyppi 3")

                End Select

            Case "Finvoice"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    Case "Finvoice"
                        cboKopiointitapa.Items.Add("Finvoice verkkolasku xml")

                End Select

            Case "Holvi"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' The format key adds a word after the bank label, so this branch does not
                    ' follow the repeated-label pattern of its neighbours.
                    Case "Holvi käyttötili"
                        cboKopiointitapa.Items.Add("Tiliote pdf maalaamalla")
                        ' Tyyppi 3 is listed before tyyppi 2; the order here affects only how the
                        ' list is displayed.
                        cboKopiointitapa.Items.Add("Tiliote pdf maalaamalla, tyyppi 3")
                        cboKopiointitapa.Items.Add("Tiliote pdf maalaamalla, tyyppi 2")
                        ' This is the only English text in the list. It has no unsuffixed
                        ' counterpart, so there is no plain Account Statement entry.
                        cboKopiointitapa.Items.Add("Account Statement, tyyppi 2")

                End Select

            Case "TITO"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    Case "TITO"
                        ' Here bank, format and method all share one text. No other branch in this
                        ' method adds that method text.
                        cboKopiointitapa.Items.Add("TITO")

                End Select

            Case "palkka.fi"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    Case "palkka.fi"
                        cboKopiointitapa.Items.Add("palkkojen tiliöintitosite csv")

                End Select

            Case "Ropo"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' Both methods end in laskuluettelo and differ only in their first word. The
                    ' ostolaskujen entry is listed first.
                    Case "Ropo"
                        cboKopiointitapa.Items.Add("ostolaskujen laskuluettelo")
                        cboKopiointitapa.Items.Add("myyntilaskujen laskuluettelo")

                End Select

            Case "Muu pääkirja"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' The format key starts with lower case csv while the bank label starts with
                    ' Muu. Three numbered csv variants are followed by one entry whose text
                    ' follows no numbering.
                    Case "csv pääkirja"
                        cboKopiointitapa.Items.Add("csv pääkirja 1")
                        cboKopiointitapa.Items.Add("csv pääkirja 2")
                        cboKopiointitapa.Items.Add("csv pääkirja 3")
                        cboKopiointitapa.Items.Add("Lean System (Roima)")

                End Select

            Case "Ecom"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    Case "Ecom"
                        cboKopiointitapa.Items.Add("Ostopäiväkirja")
                        cboKopiointitapa.Items.Add("Laskutuspäiväkirjan tilierittely")
                        cboKopiointitapa.Items.Add("Laskutuspäiväkirja laskuittain")

                End Select

            Case "Muu tiliote"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' The format label is lower case "muu tiliote" while the bank label is "Muu
                    ' tiliote". Each must match the item text of its own combo, so changing the
                    ' case of either one stops this branch from matching.
                    Case "muu tiliote"
                        ' K is added before 1 and 2, so the lettered variant is shown first.
                        cboKopiointitapa.Items.Add("muu tiliote K")
                        cboKopiointitapa.Items.Add("muu tiliote 1")
                        cboKopiointitapa.Items.Add("muu tiliote 2")

                End Select

            Case "Revolut"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' The two entries differ only by the parenthesised note, and both belong to
                    ' this single format.
                    Case "Revolut Business"
                        cboKopiointitapa.Items.Add("Transaction Statement")
                        cboKopiointitapa.Items.Add("Transaction Statement (Fee omalle rivilleen)")

                End Select

            Case "TransferWise"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' This single method is offered under a format that repeats the bank label
                    ' exactly.
                    Case "TransferWise"
                        cboKopiointitapa.Items.Add("EUR statement")

                End Select

            Case "Evelia"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' Each format under this bank yields a single method, so the format choice
                    ' alone decides which method is offered.
                    Case "Ostolaskupäiväkirja"
                        cboKopiointitapa.Items.Add("pdf Ostopäiväkirja")

                    Case "Myyntilaskupäiväkirja"
                        ' The method text says Laskupäiväkirja while the format text says
                        ' Myyntilaskupäiväkirja. The two are independent literals and need not
                        ' match each other.
                        cboKopiointitapa.Items.Add("pdf Laskupäiväkirja")


                End Select

            Case "FloMembers"
                Me.cboKopiointitapa.Text = ""
                cboKopiointitapa.Items.Clear()

                Select Case cboVerkkopankkimuoto.Text

                    ' The hyphen and capitals belong to the literal, so the format item must carry
                    ' them exactly for this branch's single method to appear.
                    Case "Ledger-summary"
                        cboKopiointitapa.Items.Add("Excel kopiointitulos")


                End Select

        End Select

    End Sub
End Class
