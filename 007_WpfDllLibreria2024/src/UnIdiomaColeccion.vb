Imports System.IO

''' <summary>
''' Lista de los idiomas reconocidos por el estándar 639-2
''' </summary>
''' <remarks>
''' Es una lista con unos 485 elementos, tal como están en el estándar ISO
''' </remarks>
<Serializable>
Public Class UnIdiomaColeccion
    Inherits List(Of UnIdiomaVO)

    ''' <summary>
    ''' This is the cache of the full catalogue, and ZGetElementById searches it whatever subset
    ''' the list itself currently shows. It is kept per instance, so each instance builds its
    ''' own 487 entries. NonSerialized keeps it out of the serialized data, so after
    ''' deserialization it is Nothing until ZCargaColeccionTodaLa or ZGetElementById rebuilds
    ''' it.
    ''' </summary>
    <NonSerialized>
    Private campoListaDeTodaLaColeccion As List(Of UnIdiomaVO) = Nothing

    ''' <summary>
    ''' Every new instance starts with the full catalogue in both the cache and the list. The
    ''' field initializer has already set the cache to Nothing when this line runs, so the build
    ''' always happens here.
    ''' </summary>
    Public Sub New()
        ' MyBase.New runs the parameterless constructor of List(Of UnIdiomaVO), so the list is
        ' empty when the next line runs. That empty list is what makes the count test inside
        ' ZCargaColeccionTodaLa see 0 against 487 and fill the list.
        MyBase.New
        ' After this call the list and the cache hold the same 487 entries in the same order.
        ' Binary deserialization of a Serializable type does not run this constructor. For that
        ' reason ZGetElementById checks for a Nothing cache itself instead of relying on this call
        ' having happened.
        ZCargaColeccionTodaLa()
    End Sub


    ''' <summary>
    ''' Carga una colección mínima de los idiomas más comunes
    ''' </summary>
    Friend Sub ZCargaColeccionMinima()
        ' Only the visible list changes. The cache keeps the full catalogue, so
        ' ZGetElementById still finds languages outside these five. A later call to
        ' ZCargaColeccionTodaLa restores the full list, because 5 differs from the cached
        ' count. Friend limits this method to callers inside the same assembly.
        Me.Clear()
        ' These five calls repeat the arguments used for the same codes in the full catalogue
        ' below. Editing one set does not change the other, so the two must be kept in step by
        ' hand.
        Me.Add(UnIdiomaVO.Create("spa", "", "es", "Spanish; Castilian", "espagnol; castillan"))
        ' The five entries are added in this order: Spanish first, then English, French, Italian
        ' and Portuguese. This is not the alphabetical order of the full catalogue. ZToCsv writes
        ' the list in list order, so a CSV taken after this method lists "spa" before "eng".
        Me.Add(UnIdiomaVO.Create("eng", "", "en", "English", "anglais"))
        ' A lookup made while only these five entries are listed still searches the cache. So "fr"
        ' or "fr-CA" returns a copy built from the catalogue entry, not from this object.
        Me.Add(UnIdiomaVO.Create("fre", "fra", "fr", "French", "français"))
        Me.Add(UnIdiomaVO.Create("ita", "", "it", "Italian", "italien"))
        ' After this line the list holds 5 entries. ZCargaColeccionCodigoDosCarateres does not
        ' filter these five. It clears them and reloads the full catalogue first, so calling it
        ' next gives the two-letter subset of all 487, not of these 5.
        Me.Add(UnIdiomaVO.Create("por", "", "pt", "Portuguese", "portugais"))
    End Sub

    ''' <summary>
    ''' Carga todas las registros que tengan código 2 caracteres
    ''' </summary>
    Friend Sub ZCargaColeccionCodigoDosCarateres()
        ' Clearing first makes the count check in ZCargaColeccionTodaLa fail every time (0
        ' against 487), so the full set is reloaded before filtering. Without it, a list that
        ' happened to hold 487 entries would be filtered as it stands.
        Me.Clear()
        ' Loads the full catalogue into the now-empty list, building the cache first if it is
        ' Nothing or empty.
        Me.ZCargaColeccionTodaLa

        'Unos pocos ddiomas no tienen código de 2 caracteres
        'Vamos a no incluidrlos en el reducido
        Dim lCorta As New List(Of UnIdiomaVO)
        ' The matches are gathered in a separate list because removing items from this list
        ' while For Each walks it would make the enumerator throw InvalidOperationException.
        For Each oRegistro In Me
            ' Entries whose two-letter code is empty or only whitespace are dropped.
            If String.IsNullOrWhiteSpace(oRegistro.Codigo_ISO_3166_ALPHA_2) = False Then
                ' The entry object itself is kept. It is not rebuilt with UnIdiomaVO.Create, as
                ' the lookup does for its result. The filtered list therefore holds the same
                ' objects that AddRange placed in the list from the cache.
                lCorta.Add(oRegistro)
            End If
        Next

        ' The list is emptied and refilled from the buffer, so it ends up holding only the
        ' kept entries, still in catalogue order. The cache is not touched, so lookups still
        ' search every language.
        Me.Clear()
        ' The buffer is walked in the order the entries were met, so the rebuilt list keeps
        ' catalogue order. For example, "aar" and "abk" stay first, and "ace", whose two-letter
        ' code is empty, is left out.
        For Each oRegistro In lCorta
            ' The count now differs from 487. A later call to ZCargaColeccionTodaLa therefore sees
            ' the mismatch and replaces this subset with the full catalogue.
            Me.Add(oRegistro)
        Next

    End Sub

    ''' <summary>
    ''' Carga la toalidad de la colección del ISO 639-2
    ''' </summary>
    Friend Sub ZCargaColeccionTodaLa()
        ' The catalogue is built only when the cache is Nothing or empty; otherwise the
        ' existing cache is reused and only the list is refilled below. Repeated calls
        ' therefore cost one build per instance, plus one after each deserialization.
        If campoListaDeTodaLaColeccion Is Nothing OrElse
           campoListaDeTodaLaColeccion.Count = 0 Then
            ' The cache is filled in place by the Adds below, one call per language. Its count
            ' reaches 487 only after the last Add, and that count is what the refill test after
            ' End If compares the list against.
            campoListaDeTodaLaColeccion = New List(Of UnIdiomaVO)

            ' Entries are added in alphabetical order of their first code, ignoring case, and
            ' the two-letter filter and the CSV export keep this order. The filtering and
            ' lookup code treat an empty code argument as having no code of that kind.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("aar", "", "aa", "Afar", "afar"))
            ' The lookup scans from the top, so a search for "ab" compares against "aa" first and
            ' stops here on the second comparison.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("abk", "", "ab", "Abkhazian", "abkhaze"))
            ' This is the first entry with an empty two-letter code.
            ' ZCargaColeccionCodigoDosCarateres drops it, so it appears only in the full list, and
            ' a search can reach it only through its three-letter code "ace".
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ace", "", "", "Achinese", "aceh"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ach", "", "", "Acoli", "acoli"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ada", "", "", "Adangme", "adangme"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ady", "", "", "Adyghe; Adygei", "adyghé"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("afa", "", "", "Afro-Asiatic languages", "afro-asiatiques, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("afh", "", "", "Afrihili", "afrihili"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("afr", "", "af", "Afrikaans", "afrikaans"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ain", "", "", "Ainu", "aïnou"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("aka", "", "ak", "Akan", "akan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("akk", "", "", "Akkadian", "akkadien"))
            ' This entry passes a second three-letter code as well as the first. The
            ' three-character search compares only Codigo_ISO_3166_ALPHA_3, so which of "alb" and
            ' "sqi" finds this language depends on the property UnIdiomaVO.Create fills from each
            ' argument.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("alb", "sqi", "sq", "Albanian", "albanais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ale", "", "", "Aleut", "aléoute"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("alg", "", "", "Algonquian languages", "algonquines, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("alt", "", "", "Southern Altai", "altai du Sud"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("amh", "", "am", "Amharic", "amharique"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ang", "", "", "English, Old(ca.450-1100)", "anglo-saxon (ca.450-1100)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("anp", "", "", "Angika", "angika"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("apa", "", "", "Apache languages", "apaches, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ara", "", "ar", "Arabic", "arabe"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("arc", "", "", "Official Aramaic (700-300 BCE); Imperial Aramaic (700-300 BCE)", "araméen (700-300 BCE)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("arg", "", "an", "Aragonese", "aragonais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("arm", "hye", "hy", "Armenian", "arménien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("arn", "", "", "Mapudungun; Mapuche", "mapudungun; mapuche; mapuce"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("arp", "", "", "Arapaho", "arapaho"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("art", "", "", "Artificial languages", "artificielles, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("arw", "", "", "Arawak", "arawak"))
            ' The two-letter code is stored with an upper-case S. The two-letter filter keeps the
            ' entry because the text is not blank. A lookup for "as", "AS" or "as-IN" upper-cases
            ' to "AS", and "As".ToUpper is also "AS", so all three find this entry.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("asm", "", "As", "Assamese", "assamais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ast", "", "", "Asturian; Bable; Leonese; Asturleonese", "asturien; bable; léonais; asturoléonais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ath", "", "", "Athapascan languages", "athapascanes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("aus", "", "", "Australian languages", "australiennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ava", "", "av", "Avaric", "avar"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ave", "", "ae", "Avestan", "avestique"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("awa", "", "", "Awadhi", "awadhi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("aym", "", "ay", "Aymara", "aymara"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("aze", "", "az", "Azerbaijani", "azéri"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bad", "", "", "Banda languages", "banda, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bai", "", "", "Bamileke languages", "bamiléké, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bak", "", "ba", "Bashkir", "bachkir"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bal", "", "", "Baluchi", "baloutchi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bam", "", "bm", "Bambara", "bambara"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ban", "", "", "Balinese", "balinais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("baq", "eus", "eu", "Basque", "basque"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bas", "", "", "Basa", "basa"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bat", "", "", "Baltic languages", "baltes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bej", "", "", "Beja; Bedawiyet", "bedja"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bel", "", "be", "Belarusian", "biélorusse"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bem", "", "", "Bemba", "bemba"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ben", "", "bn", "Bengali", "bengali"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ber", "", "", "Berber languages", "berbères, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bho", "", "", "Bhojpuri", "bhojpuri"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bih", "", "bh", "Bihari languages", "langues biharis"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bik", "", "", "Bikol", "bikol"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bin", "", "", "Bini; Edo", "bini; edo"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bis", "", "bi", "Bislama", "bichlamar"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bla", "", "", "Siksika", "blackfoot"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bnt", "", "", "Bantu languages", "bantou, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bos", "", "bs", "Bosnian", "bosniaque"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bra", "", "", "Braj", "braj"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bre", "", "br", "Breton", "breton"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("btk", "", "", "Batak languages", "batak, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bua", "", "", "Buriat", "bouriate"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bug", "", "", "Buginese", "bugi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bul", "", "bg", "Bulgarian", "bulgare"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("bur", "mya", "my", "Burmese", "birman"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("byn", "", "", "Blin; Bilin", "blin; bilen"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cad", "", "", "Caddo", "caddo"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cai", "", "", "Central American Indian languages", "amérindiennes de l'Amérique centrale, langues)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("car", "", "", "Galibi Carib", "karib; galibi; carib"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cat", "", "ca", "Catalan; Valencian", "catalan; valencien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cau", "", "", "Caucasian languages", "caucasiennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ceb", "", "", "Cebuano", "cebuano"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cel", "", "", "Celtic languages", "celtiques, langues; celtes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cha", "", "ch", "Chamorro", "chamorro"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("chb", "", "", "Chibcha", "chibcha"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("che", "", "ce", "Chechen", "tchétchène"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("chg", "", "", "Chagatai", "djaghataï"))
            ' Worked trace: "zh-TW" has five characters and a hyphen in the third position. It is
            ' trimmed to "zh", upper-cased to "ZH", and matched here. "zho" and "chi" go down the
            ' three-character branch instead.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("chi", "zho", "zh", "Chinese", "chinois"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("chk", "", "", "Chuukese", "chuuk"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("chm", "", "", "Mari", "mari"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("chn", "", "", "Chinook jargon", "chinook, jargon"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cho", "", "", "Choctaw", "choctaw"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("chp", "", "", "Chipewyan; Dene Suline", "chipewyan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("chr", "", "", "Cherokee", "cherokee"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("chu", "", "cu", "church Slavic; Old Slavonic; Church Slavonic; Old Bulgarian; Old Church Slavonic", "slavon d'église; vieux slave; slavon liturgique; vieux bulgare)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("chv", "", "cv", "chuvash", "tchouvache"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("chy", "", "", "Cheyenne", "cheyenne"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cmc", "", "", "Chamic languages", "chames, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cnr", "", "", "Montenegrin", "monténégrin"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cop", "", "", "Coptic", "copte"))
            ' The mixed-case code upper-cases to "COR". A three-letter lookup for "cor", "Cor" or
            ' "COR" therefore compares equal here, provided this first argument is what fills
            ' Codigo_ISO_3166_ALPHA_3. The two-letter lookup "kw" finds the entry through its
            ' other code.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cOr", "", "kw", "cornish", "cornique"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cos", "", "co", "corsican", "corse"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cpe", "", "", "Creoles And pidgins, English based", "créoles et pidgins basés sur l'anglais)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cpf", "", "", "Creoles And pidgins, French-based", "créoles et pidgins basés sur le français"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cpp", "", "", "Creoles and pidgins, Portuguese-based", "créoles et pidgins basés sur le portugais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cre", "", "cr", "cree", "cree"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("crh", "", "", "Crimean Tatar; Crimean Turkish", "tatar de Crimé"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("crp", "", "", "Creoles And pidgins", "créoles et pidgins"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("csb", "", "", "Kashubian", "kachoube"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cus", "", "", "Cushitic languages", "couchitiques, langues"))
            ' Worked trace: "cs-CZ" becomes "cs" and then "CS". The scan passes every earlier
            ' entry, whose two-letter codes upper-case to other values or to an empty string, and
            ' stops here.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("cze", "ces", "cs", "Czech", "tchèque"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("dak", "", "", "Dakota", "dakota"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("dan", "", "da", "Danish", "danois"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("dar", "", "", "Dargwa", "dargwa"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("day", "", "", "Land Dayak languages", "dayak, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("del", "", "", "Delaware", "delaware"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("den", "", "", "Slave (Athapascan)", "esclave (athapascan)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("dgr", "", "", "Dogrib", "dogrib"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("din", "", "", "Dinka", "dinka"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("div", "", "dv", "Divehi; Dhivehi; Maldivian", "maldivien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("doi", "", "", "Dogri", "dogri"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("dra", "", "", "Dravidian languages", "dravidiennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("dsb", "", "", "Lower Sorbian", "bas-sorabe"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("dua", "", "", "Duala", "douala"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("dum", "", "", "Dutch, Middle (ca.1050-1350)", "néerlandais moyen (ca. 1050-1350)"))
            ' A lookup for "nl-BE" takes the locale branch and arrives as "NL". The country part
            ' "BE" is discarded, so every locale of this language returns the same entry.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("dut", "nld", "nl", "Dutch; Flemish", "néerlandais; flamand"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("dyu", "", "", "Dyula", "dioula"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("dzo", "", "dz", "Dzongkha", "dzongkha"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("efi", "", "", "Efik", "efik"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("egy", "", "", "Egyptian (Ancient)", "égyptien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("eka", "", "", "Ekajuk", "ekajuk"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("elx", "", "", "Elamite", "élamite"))
            ' This is the 124th catalogue entry. An "en" or "en-US" lookup therefore makes 123
            ' unequal comparisons before matching here and leaving the loop with Exit For.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("eng", "", "en", "English", "anglais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("enm", "", "", "English, Middle(1100 - 1500)", "anglais moyen (1100-1500)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("epo", "", "eo", "Esperanto", "espéranto"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("est", "", "et", "Estonian", "estonien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ewe", "", "ee", "Ewe", "éwé"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ewo", "", "", "Ewondo", "éwondo"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fan", "", "", "Fang", "fang"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fao", "", "fo", "Faroese", "féroïen"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fat", "", "", "Fanti", "fanti"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fij", "", "fj", "Fijian", "fidjien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fil", "", "", "Filipino; Pilipino", "filipino; pilipino"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fin", "", "fi", "Finnish", "finnois"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fiu", "", "", "Finno-Ugrian languages", "finno-ougriennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fon", "", "", "Fon", "fon"))
            ' The same arguments appear in ZCargaColeccionMinima. The two calls create separate
            ' entries, so after ZCargaColeccionMinima the French entry in the list is not the
            ' object held at this position in the cache.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fre", "fra", "fr", "French", "français"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("frm", "", "", "French, Middle(ca.1400-1600)", "français moyen (1400-1600)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fro", "", "", "French, Old (842-ca.1400)", "français ancien (842-ca.1400)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("frr", "", "", "Northern Frisian", "frison septentrional"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("frs", "", "", "Eastern Frisian", "frison oriental"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fry", "", "fy", "Western Frisian", "frison occidental"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ful", "", "ff", "Fulah", "peul"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("fur", "", "", "Friulian", "frioulan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gaa", "", "", "Ga", "ga"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gay", "", "", "Gayo", "gayo"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gba", "", "", "Gbaya", "gbaya"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gem", "", "", "Germanic languages", "germaniques, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("geo", "kat", "ka", "Georgian", "géorgien"))
            ' Worked trace: "de-AT" becomes "de" and then "DE", and matches here. "deu" or "ger"
            ' has three characters, so it skips the locale test and searches
            ' Codigo_ISO_3166_ALPHA_3 instead.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ger", "deu", "de", "German", "allemand"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gez", "", "", "Geez", "guèze"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gil", "", "", "Gilbertese", "kiribati"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gla", "", "gd", "Gaelic; Scottish Gaelic", "gaélique; gaélique écossais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gle", "", "ga", "Irish", "irlandais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("glg", "", "gl", "Galician", "galicien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("glv", "", "gv", "Manx", "manx; mannois"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gmh", "", "", "German, Middle High (ca.1050-1500)", "allemand, moyen haut (ca. 1050-1500)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("goh", "", "", "German, Old High (ca.750-1050)", "allemand, vieux haut (ca. 750-1050)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gon", "", "", "Gondi", "gond"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gor", "", "", "Gorontalo", "gorontalo"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("got", "", "", "Gothic", "gothique"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("grb", "", "", "Grebo", "grebo"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("grc", "", "", "Greek, Ancient (to 1453)", "grec ancien (jusqu à 1453)"))
            ' The English name contains a hyphen and parentheses. These are plain text inside the
            ' name argument and play no part in the lookup, which reads only the code properties.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gre", "ell", "el", "Greek, Modern(1453 -)", "grec moderne (après 1453)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("grn", "", "gn", "Guarani", "guarani"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gsw", "", "", "Swiss German; Alemannic; Alsatian", "suisse alémanique; alémanique; alsacien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("guj", "", "gu", "Gujarati", "goudjrati"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("gwi", "", "", "Gwich In", "gwich In"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hai", "", "", "Haida", "haida"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hat", "", "ht", "Haitian; Haitian Creole", "haïtien; créole haïtien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hau", "", "ha", "Hausa", "haoussa"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("haw", "", "", "Hawaiian", "hawaïen"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("heb", "", "he", "Hebrew", "hébreu"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("her", "", "hz", "Herero", "herero"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hil", "", "", "Hiligaynon", "hiligaynon"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("him", "", "", "Himachali languages; Western Pahari languages", "langues himachalis; langues paharis occidentales"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hin", "", "hi", "Hindi", "hindi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hit", "", "", "Hittite", "hittite"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hmn", "", "", "Hmong; Mong", "hmong"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hmo", "", "ho", "Hiri Motu", "hiri motu"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hrv", "", "hr", "croatian", "croate"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hsb", "", "", "Upper Sorbian", "haut-sorabe"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hun", "", "hu", "Hungarian", "hongrois"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("hup", "", "", "Hupa", "hupa"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("iba", "", "", "Iban", "iban"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ibo", "", "ig", "Igbo", "igbo"))
            ' "is-IS" is trimmed to "is" and upper-cased to "IS". The stored "Is" also upper-cases
            ' to "IS", so the mixed case written here does not stop the match.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ice", "isl", "Is", "Icelandic", "islandais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ido", "", "io", "Ido", "ido"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("iii", "", "ii", "Sichuan Yi; Nuosu", "yi de Sichuan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ijo", "", "", "Ijo languages", "ijo, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("iku", "", "iu", "Inuktitut", "inuktitut"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ile", "", "ie", "Interlingue; Occidental", "interlingue"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ilo", "", "", "Iloko", "ilocano"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ina", "", "ia", "Interlingua (International Auxiliary Language Association)", "interlingua (langue auxiliaire internationale)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("inc", "", "", "Indic languages", "indo-aryennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ind", "", "id", "Indonesian", "indonésien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ine", "", "", "Indo-European languages", "indo-européennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("inh", "", "", "Ingush", "ingouche"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ipk", "", "ik", "Inupiaq", "inupiaq"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ira", "", "", "Iranian languages", "iraniennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("iro", "", "", "Iroquoian languages", "iroquoises, langues"))
            ' The same arguments appear in ZCargaColeccionMinima. A change to the names or codes
            ' here does not reach the five-entry list unless it is copied there too.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ita", "", "it", "Italian", "italien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("jav", "", "jv", "Javanese", "javanais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("jbo", "", "", "Lojban", "lojban"))
            ' Worked trace: "ja-JP" becomes "JA" and matches here. "jp" has two characters but no
            ' entry's two-letter code upper-cases to "JP", so it ends with
            ' UnIdiomaVONothing.CreateNew().
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("jpn", "", "ja", "Japanese", "japonais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("jpr", "", "", "Judeo-Persian", "judéo-persan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("jrb", "", "", "Judeo-Arabic", "judéo-arabe"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kaa", "", "", "Kara-Kalpak", "karakalpak"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kab", "", "", "Kabyle", "kabyle"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kac", "", "", "Kachin; Jingpho", "kachin; jingpho"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kal", "", "kl", "Kalaallisut; Greenlandic", "groenlandais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kam", "", "", "Kamba", "kamba"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kan", "", "kn", "Kannada", "kannada"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kar", "", "", "Karen languages", "karen, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kas", "", "ks", "Kashmiri", "kashmiri"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kau", "", "kr", "Kanuri", "kanouri"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kaw", "", "", "Kawi", "kawi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kaz", "", "kk", "Kazakh", "kazakh"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kbd", "", "", "Kabardian", "kabardien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kha", "", "", "Khasi", "khasi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("khi", "", "", "Khoisan languages", "khoïsan, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("khm", "", "km", "Central Khmer", "khmer central"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kho", "", "", "Khotanese; Sakan", "khotanais; sakan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kik", "", "ki", "Kikuyu; Gikuyu", "kikuyu"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kin", "", "rw", "Kinyarwanda", "rwanda"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kir", "", "ky", "Kirghiz; Kyrgyz", "kirghiz"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kmb", "", "", "Kimbundu", "kimbundu"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kok", "", "", "Konkani", "konkani"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kom", "", "kv", "Komi", "kom"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kon", "", "kg", "Kongo", "kongo"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kor", "", "ko", "Korean", "coréen"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kos", "", "", "Kosraean", "kosrae"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kpe", "", "", "Kpelle", "kpellé"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("krc", "", "", "Karachay-Balkar", "karatchai balkar"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("krl", "", "", "Karelian", "carélien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kro", "", "", "Kru languages", "krou, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kru", "", "", "Kurukh", "kurukh"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kua", "", "kj", "Kuanyama; Kwanyama", "kuanyama; kwanyama"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kum", "", "", "Kumyk", "koumyk"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kur", "", "ku", "Kurdish", "kurde"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("kut", "", "", "Kutenai", "kutenai"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lad", "", "", "Ladino", "judéo-espagnol"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lah", "", "", "Lahnda", "lahnda"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lam", "", "", "Lamba", "lamba"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lao", "", "lo", "Lao", "lao"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lat", "", "la", "Latin", "latin"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lav", "", "lv", "Latvian", "letton"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lez", "", "", "Lezghian", "lezghien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lim", "", "li", "Limburgan; Limburger; Limburgish", "limbourgeois"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lin", "", "ln", "Lingala", "lingala"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lit", "", "lt", "Lithuanian", "lituanien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lol", "", "", "Mongo", "mongo"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("loz", "", "", "Lozi", "lozi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ltz", "", "lb", "Luxembourgish; Letzeburgesch", "luxembourgeois"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lua", "", "", "Luba-Lulua", "luba-lulua"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lub", "", "lu", "Luba-Katanga", "luba-katanga"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lug", "", "lg", "Ganda", "ganda"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lui", "", "", "Luiseno", "luiseno"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lun", "", "", "Lunda", "lunda"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("luo", "", "", "Luo (Kenya And Tanzania)", "luo (Kenya et Tanzanie)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("lus", "", "", "Lushai", "lushai"))
            ' This is one of the entries given both a first and a second three-letter code. The
            ' three-character branch can match only the one that ends up in
            ' Codigo_ISO_3166_ALPHA_3.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mac", "mkd", "mk", "Macedonian", "macédonien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mad", "", "", "Madurese", "madourais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mag", "", "", "Magahi", "magahi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mah", "", "mh", "Marshallese", "marshall"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mai", "", "", "Maithili", "maithili"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mak", "", "", "Makasar", "makassar"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mal", "", "ml", "Malayalam", "malayalam"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("man", "", "", "Mandingo", "mandingue"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mao", "mri", "mi", "Maori", "maori"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("map", "", "", "Austronesian languages", "austronésiennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mar", "", "mr", "Marathi", "marathe"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mas", "", "", "Masai", "massaï"))
            ' The two-letter code "ms" is matched case-insensitively, so "MS", "ms" and "ms-MY"
            ' all reach this entry.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("may", "msa", "ms", "Malay", "malais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mdf", "", "", "Moksha", "moksa"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mdr", "", "", "Mandar", "mandar"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("men", "", "", "Mende", "mendé"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mga", "", "", "Irish, Middle (900-1200)", "irlandais moyen (900-1200)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mic", "", "", "Mi kmaq; Micmac", "mi kmaq; micmac"))
            ' Upper-cased, the code reads "MIN". Compared without regard to case, it sits between
            ' "mic" and "mis", which keeps the catalogue order alphabetical.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("Min", "", "", "Minangkabau", "minangkabau"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mis", "", "", "Uncoded languages", "langues non codées"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mkh", "", "", "Mon-Khmer languages", "môn-khmer, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mlg", "", "mg", "Malagasy", "malgache"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mlt", "", "mt", "Maltese", "maltais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mnc", "", "", "Manchu", "mandchou"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mni", "", "", "Manipuri", "manipuri"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mno", "", "", "Manobo languages", "manobo, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("moh", "", "", "Mohawk", "mohawk"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mon", "", "mn", "Mongolian", "mongol"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mos", "", "", "Mossi", "moré"))
            ' This entry has no two-letter code. ZCargaColeccionCodigoDosCarateres drops it, and
            ' the only way ZGetElementById can return it is a three-character search.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mul", "", "", "Multiple languages", "multilingue"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mun", "", "", "Munda languages", "mounda, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mus", "", "", "Creek", "muskogee"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mwl", "", "", "Mirandese", "mirandais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("mwr", "", "", "Marwari", "marvari"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("myn", "", "", "Mayan languages", "maya, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("myv", "", "", "Erzya", "erza"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nah", "", "", "Nahuatl languages", "nahuatl, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nai", "", "", "North American Indian languages", "nord-amérindiennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nap", "", "", "Neapolitan", "napolitain"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nau", "", "na", "Nauru", "nauruan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nav", "", "nv", "Navajo; Navaho", "navaho"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nbl", "", "nr", "Ndebele, South; South Ndebele", "ndébélé du Sud"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nde", "", "nd", "Ndebele, North; North Ndebele", "ndébélé du Nord"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ndo", "", "ng", "Ndonga", "ndonga"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nds", "", "", "Low German; Low Saxon; German, Low; Saxon, Low", "bas allemand; bas saxon; allemand, bas; saxon, bas"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nep", "", "ne", "Nepali", "népalais"))
            ' The code is a string literal, so its spelling as a Visual Basic keyword has no
            ' effect. A lookup for "new" or "NEW" upper-cases to "NEW" and is compared against
            ' "New".ToUpper, which gives the same text.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("New", "", "", "Nepal Bhasa; Newari", "nepal bhasa; newari"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nia", "", "", "Nias", "nias"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nic", "", "", "Niger-Kordofanian languages", "nigéro-kordofaniennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("niu", "", "", "Niuean", "niué"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nno", "", "nn", "Norwegian Nynorsk; Nynorsk, Norwegian", "norvégien nynorsk; nynorsk, norvégien"))
            ' "nb" and "nn" are separate two-letter codes, so "nb-NO" and "nn-NO" each reach their
            ' own entry. The entry below keeps a third code, "no", for the general language.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nob", "", "nb", "Bokmål, Norwegian; Norwegian Bokmål", "norvégien bokmål"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nog", "", "", "Nogai", "nogaï; nogay"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("non", "", "", "Norse, Old", "norrois, vieux"))
            ' Worked trace: "no" matches here and not at the two Norwegian entries just above,
            ' because each of those holds a different two-letter code.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nor", "", "no", "Norwegian", "norvégien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nqo", "", "", "N'Ko", "n'ko"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nso", "", "", "Pedi; Sepedi; Northern Sotho", "pedi; sepedi; sotho du Nord"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nub", "", "", "Nubian languages", "nubiennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nwc", "", "", "Classical Newari; Old Newari; Classical Nepal Bhasa", "newari classique"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nya", "", "ny", "chichewa; Chewa; Nyanja", "chichewa; chewa; nyanja"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nym", "", "", "Nyamwezi", "nyamwezi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nyn", "", "", "Nyankole", "nyankolé"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nyo", "", "", "Nyoro", "nyoro"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("nzi", "", "", "Nzima", "nzema"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("oci", "", "oc", "Occitan (post 1500)", "occitan (après 1500)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("oji", "", "oj", "Ojibwa", "ojibwa"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ori", "", "or", "Oriya", "oriya"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("orm", "", "om", "Oromo", "galla"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("osa", "", "", "Osage", "osage"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("oss", "", "os", "Ossetian; Ossetic", "ossète"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ota", "", "", "Turkish, Ottoman(1500 - 1928)", "turc ottoman (1500-1928)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("oto", "", "", "Otomian languages", "otomi, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("paa", "", "", "Papuan languages", "papoues, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pag", "", "", "Pangasinan", "pangasinan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pal", "", "", "Pahlavi", "pahlavi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pam", "", "", "Pampanga; Kapampangan", "pampangan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pan", "", "pa", "Panjabi; Punjabi", "pendjabi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pap", "", "", "Papiamento", "papiamento"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pau", "", "", "Palauan", "palau"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("peo", "", "", "Persian, Old (ca.600-400 B.C.)", "perse, vieux (ca. 600-400 av. J.-C.)"))
            ' Worked trace: "fa-IR" is trimmed to "fa", upper-cased to "FA", and matched here
            ' after the scan passes every entry above this one.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("per", "fas", "fa", "Persian", "persan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("phi", "", "", "Philippine languages", "philippines, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("phn", "", "", "Phoenician", "phénicien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pli", "", "pi", "Pali", "pali"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pol", "", "pl", "Polish", "polonais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pon", "", "", "Pohnpeian", "pohnpei"))
            ' Worked trace for the locale example in the lookup summary: "pt-BR" has length 5 with
            ' "-" at index 2. It is cut to "pt" and upper-cased to "PT", matches this entry in the
            ' Case 2 loop, and a copy of it made by UnIdiomaVO.Create is returned.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("por", "", "pt", "Portuguese", "portugais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pra", "", "", "Prakrit languages", "prâkrit, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pro", "", "", "Provençal, Old(To 1500); Occitan, Old(To 1500)", "provençal ancien (jusqu'à 1500); occitan ancien (jusqu'à 1500)"))
            ' This is the last entry before the seven-character reserved code. Two- and
            ' three-character searches for codes from here on skip that reserved entry without
            ' matching it.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("pus", "", "ps", "Pushto; Pashto", "pachto"))
            ' This code is seven characters long. ZGetElementById accepts only two or three
            ' characters, so it never returns this entry, which therefore shows up only in the
            ' full list and in the CSV export.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("qaa-qtz", "", "", "Reserved For local use", "réservée à l'usage local"))
            ' Catalogue order carries on after the reserved range, so "que" follows "qaa-qtz" and
            ' the CSV export keeps that sequence.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("que", "", "qu", "Quechua", "quechua"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("raj", "", "", "Rajasthani", "rajasthani"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("rap", "", "", "Rapanui", "rapanui"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("rar", "", "", "Rarotongan; Cook Islands Maori", "rarotonga; maori des îles Cook"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("roa", "", "", "Romance languages", "romanes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("roh", "", "rm", "Romansh", "romanche"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("rom", "", "", "Romany", "tsigane"))
            ' This is another entry with both a first and a second three-letter code. Only the
            ' value held in Codigo_ISO_3166_ALPHA_3 can be found by "rum" or "ron".
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("rum", "ron", "ro", "Romanian; Moldavian; Moldovan", "roumain; moldave"))
            ' The capital R does not affect lookups, because both sides are upper-cased. "rn"
            ' reaches this entry through its two-letter code, and "run" reaches it through its
            ' three-letter code.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("Run", "", "rn", "Rundi", "rundi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("rup", "", "", "Aromanian; Arumanian; Macedo-Romanian", "aroumain; macédo-roumain"))
            ' Worked trace: "ru-RU" becomes "RU" and matches here. "rus" takes the three-character
            ' branch and matches the same entry through the other property.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("rus", "", "ru", "Russian", "russe"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sad", "", "", "Sandawe", "sandawe"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sag", "", "sg", "Sango", "sango"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sah", "", "", "Yakut", "iakoute"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sai", "", "", "South American Indian languages", "sud-amérindiennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sal", "", "", "Salishan languages", "salishennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sam", "", "", "Samaritan Aramaic", "samaritain"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("san", "", "sa", "Sanskrit", "sanskrit"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sas", "", "", "Sasak", "sasak"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sat", "", "", "Santali", "santal"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("scn", "", "", "Sicilian", "sicilien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sco", "", "", "Scots", "écossais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sel", "", "", "Selkup", "selkoupe"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sem", "", "", "Semitic languages", "sémitiques, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sga", "", "", "Irish, Old(to 900)", "irlandais ancien (jusqu'à 900)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sgn", "", "", "Sign Languages", "langues des signes"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("shn", "", "", "Shan", "chan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sid", "", "", "Sidamo", "sidamo"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sin", "", "si", "Sinhala; Sinhalese", "singhalais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sio", "", "", "Siouan languages", "sioux, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sit", "", "", "Sino-Tibetan languages", "sino-tibétaines, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sla", "", "", "Slavic languages", "slaves, langues"))
            ' "sk-SK" becomes "SK" and stops here. Whichever of "slo" and "slk" lands in
            ' Codigo_ISO_3166_ALPHA_3 is the three-letter code that finds it.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("slo", "slk", "sk", "Slovak", "slovaque"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("slv", "", "sl", "Slovenian", "slovène"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sma", "", "", "Southern Sami", "sami du Sud"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sme", "", "se", "Northern Sami", "sami du Nord"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("smi", "", "", "Sami languages", "sames, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("smj", "", "", "Lule Sami", "sami de Lule"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("smn", "", "", "Inari Sami", "sami d'Inari"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("smo", "", "sm", "Samoan", "samoan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sms", "", "", "Skolt Sami", "sami skolt"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sna", "", "sn", "Shona", "shona"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("snd", "", "sd", "Sindhi", "sindhi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("snk", "", "", "Soninke", "soninké"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sog", "", "", "Sogdian", "sogdien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("som", "", "so", "Somali", "somali"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("son", "", "", "Songhai languages", "songhai, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sot", "", "st", "Sotho, Southern", "sotho du Sud"))
            ' Continuing the "es-ES" example in the lookup, the Case 2 loop compares "ES" against
            ' every entry above and matches here first. This is the catalogue entry, not the one
            ' added by ZCargaColeccionMinima.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("spa", "", "es", "Spanish; Castilian", "espagnol; castillan"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("srd", "", "sc", "Sardinian", "sarde"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("srn", "", "", "Sranan Tongo", "sranan tongo"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("srp", "", "sr", "Serbian", "serbe"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("srr", "", "", "Serer", "sérère"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ssa", "", "", "Nilo-Saharan languages", "nilo-sahariennes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ssw", "", "ss", "Swati", "swati"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("suk", "", "", "Sukuma", "sukuma"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sun", "", "su", "Sundanese", "soundanais"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sus", "", "", "Susu", "soussou"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("sux", "", "", "Sumerian", "sumérien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("swa", "", "sw", "Swahili", "swahili"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("swe", "", "sv", "Swedish", "suédois"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("syc", "", "", "Classical Syriac", "syriaque classique"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("syr", "", "", "Syriac", "syriaque"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tah", "", "ty", "Tahitian", "tahitien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tai", "", "", "Tai languages", "tai, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tam", "", "ta", "Tamil", "tamoul"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tat", "", "tt", "Tatar", "tatar"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tel", "", "te", "Telugu", "télougou"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tem", "", "", "Timne", "temne"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ter", "", "", "Tereno", "tereno"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tet", "", "", "Tetum", "tetum"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tgk", "", "tg", "Tajik", "tadjik"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tgl", "", "tl", "Tagalog", "tagalog"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tha", "", "th", "Thai", "thaï"))
            ' "bo-CN" becomes "BO" and finds this entry. The five-character locale rule checks
            ' only the shape of the input, so the country part is never compared with anything.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tib", "bod", "bo", "Tibetan", "tibétain"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tig", "", "", "Tigre", "tigré"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tir", "", "ti", "Tigrinya", "tigrigna"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tiv", "", "", "Tiv", "tiv"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tkl", "", "", "Tokelau", "tokelau"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tlh", "", "", "Klingon; tlhIngan-Hol", "klingon"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tli", "", "", "Tlingit", "tlingit"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tmh", "", "", "Tamashek", "tamacheq"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tog", "", "", "Tonga (Nyasa)", "tonga (Nyasa)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ton", "", "to", "Tonga (Tonga Islands)", "tongan (Îles Tonga)"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tpi", "", "", "Tok Pisin", "tok pisin"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tsi", "", "", "Tsimshian", "tsimshian"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tsn", "", "tn", "Tswana", "tswana"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tso", "", "ts", "Tsonga", "tsonga"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tuk", "", "tk", "Turkmen", "turkmène"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tum", "", "", "Tumbuka", "tumbuka"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tup", "", "", "Tupi languages", "tupi, langues"))
            ' "tr-TR" is trimmed and upper-cased to "TR" and matches here. "tr_TR", with an
            ' underscore, is not trimmed, and at five characters it falls into Case Else and
            ' throws.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tur", "", "tr", "Turkish", "turc"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tut", "", "", "Altaic languages", "altaïques, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tvl", "", "", "Tuvalu", "tuvalu"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("twi", "", "tw", "Twi", "twi"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("tyv", "", "", "Tuvinian", "touva"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("udm", "", "", "Udmurt", "oudmourte"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("uga", "", "", "Ugaritic", "ougaritique"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("uig", "", "ug", "Uighur; Uyghur", "ouïgour"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ukr", "", "uk", "Ukrainian", "ukrainien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("umb", "", "", "Umbundu", "umbundu"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("und", "", "", "Undetermined", "indéterminée"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("urd", "", "ur", "Urdu", "ourdou"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("uzb", "", "uz", "Uzbek", "ouszbek"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("vai", "", "", "Vai", "vaï"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ven", "", "ve", "Venda", "venda"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("vie", "", "vi", "Vietnamese", "vietnamien"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("vol", "", "vo", "Volapük", "volapük"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("vot", "", "", "Votic", "vote"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("wak", "", "", "Wakashan languages", "wakashanes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("wal", "", "", "Wolaitta; Wolaytta", "wolaitta; wolaytta"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("war", "", "", "Waray", "waray"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("was", "", "", "Washo", "washo"))
            ' This is another entry with both a first and a second three-letter code. A two-letter
            ' search for "cy" is unaffected by which of the two is stored in
            ' Codigo_ISO_3166_ALPHA_3.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("wel", "cym", "cy", "Welsh", "gallois"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("wen", "", "", "Sorbian languages", "sorabes, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("wln", "", "wa", "Walloon", "wallon"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("wol", "", "wo", "Wolof", "wolof"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("xal", "", "", "Kalmyk; Oirat", "kalmouk; oïrat"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("xho", "", "xh", "Xhosa", "xhosa"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("yao", "", "", "Yao", "yao"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("yap", "", "", "Yapese", "yapois"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("yid", "", "yi", "Yiddish", "yiddish"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("yor", "", "yo", "Yoruba", "yoruba"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("ypk", "", "", "Yupik languages", "yupik, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("zap", "", "", "Zapotec", "zapotèque"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("zbl", "", "", "Blissymbols; Blissymbolics; Bliss", "symboles Bliss; Bliss"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("zen", "", "", "Zenaga", "zenaga"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("zgh", "", "", "Standard Moroccan Tamazight", "amazighe standard marocain"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("zha", "", "za", "Zhuang; Chuang", "zhuang; chuang"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("znd", "", "", "Zande languages", "zandé, langues"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("zul", "", "zu", "Zulu", "zoulou"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("zun", "", "", "Zuni", "zuni"))
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("zxx", "", "", "No linguistic content; Not applicable", "pas de contenu linguistique; non applicable"))
            ' After this last Add the cache holds 487 entries. That is the count the list is
            ' compared against just below, and the size later calls reuse without rebuilding.
            campoListaDeTodaLaColeccion.Add(UnIdiomaVO.Create("zza", "", "", "Zaza; Dimili; Dimli; Kirdki; Kirmanjki; Zazaki", "zaza; dimili; dimli; kirdki; kirmanjki; zazaki"))
        End If

        ' The refill is decided by count alone. A list that already holds 487 entries is left
        ' as it is, even if those entries are not the catalogue ones. Any other count, zero
        ' included, is cleared and refilled from the cache. Example: after
        ' ZCargaColeccionMinima the list holds 5, and since 5 <> 487 the full set comes back.
        If Me.Count <> campoListaDeTodaLaColeccion.Count Then
            ' Clearing before AddRange keeps the refill from appending the catalogue after
            ' entries already in the list, which would leave duplicates.
            Me.Clear
            ' AddRange appends the cached entries in cache order. The list and cache counts then
            ' match, so a second call to this method skips both the build and the refill.
            Me.AddRange(campoListaDeTodaLaColeccion)
        End If

    End Sub

    ''' <summary>
    ''' Finds a language by two-letter code, three-letter code, or a locale such as "pt-BR". It
    ''' always searches the full cached catalogue, not the entries currently in the list, and
    ''' the first match in catalogue order wins. It never returns Nothing. Blank input, an empty
    ''' cache and an unknown code all yield UnIdiomaVONothing.CreateNew(), while a code of the
    ''' wrong length throws ArgumentException.
    ''' </summary>
    Public Function ZGetElementById(paramCodigo_ISO_3166_ALPHA As String) As UnIdiomaVO
        ' Every path that reaches the final Return assigns this in the If/Else after End Select.
        ' The early Returns assign it just before leaving, and Case Else leaves by throwing.
        Dim retorno As UnIdiomaVO

        ' Nothing, an empty string and whitespace-only text return the null object without
        ' loading the cache or throwing.
        If String.IsNullOrWhiteSpace(paramCodigo_ISO_3166_ALPHA) Then
            ' On this path the cache is never touched, so a blank query on a deserialized instance
            ' does not start the rebuild further down.
            retorno = UnIdiomaVONothing.CreateNew()
            ' Returning here skips the cache check, the locale trim and the search, so no
            ' ArgumentException is possible for blank input.
            Return retorno
        Else
            ' Keeps the text exactly as received, before the locale trim and upper-casing, so
            ' the error message shows what the caller actually passed.
            Dim wrkCodigoParam As String = paramCodigo_ISO_3166_ALPHA
            ' A deserialized instance reaches this point with the cache set to Nothing,
            ' because the field is marked NonSerialized. The rebuild goes through
            ' ZCargaColeccionTodaLa, and that method also replaces the list's own contents
            ' with all 487 catalogue entries whenever the counts differ. The list's entries
            ' are therefore saved first and put back afterwards, so a five-entry or
            ' two-letter-only list keeps its subset.
            If campoListaDeTodaLaColeccion Is Nothing Then
                ' The copy is taken while the list still holds its deserialized entries, before
                ' ZCargaColeccionTodaLa can overwrite them. Example: a five-entry list is copied
                ' here, the catalogue is built and the list grows to 487, and the two lines below
                ' put the five back.
                Dim lActual As New List(Of UnIdiomaVO)(Me)
                ' This call builds the cache, which is the purpose of this block. With a list
                ' count such as 5 that differs from 487, it also refills the list with the
                ' catalogue, which the next two lines undo.
                ZCargaColeccionTodaLa()
                ' If the saved list held exactly 487 entries, ZCargaColeccionTodaLa left it
                ' untouched, and this clear and AddRange simply put back the same entries in the
                ' same order.
                Me.Clear()
                Me.AddRange(lActual)
            End If
            ' If the cache is still empty, the null object is returned instead of searching.
            If campoListaDeTodaLaColeccion.Count = 0 Then
                ' The block above ensures the cache is no longer Nothing here, so reading Count
                ' cannot fail on a Nothing reference.
                retorno = UnIdiomaVONothing.CreateNew()
                Return retorno
            End If

            'Puede que sea un LOCALE, que incluye guión y el país asociado
            If paramCodigo_ISO_3166_ALPHA.Length = 5 AndAlso
                  paramCodigo_ISO_3166_ALPHA.Substring(2, 1) = "-" Then
                ' A five-character value with a hyphen in the third position is taken as a
                ' locale, and only the language part is kept. Example: "es-ES" becomes "es"
                ' and then "ES". Other shapes are not trimmed, so "es_ES", "fil-PH" or
                ' "zh-Hant-TW" reach the length check unchanged and raise ArgumentException.
                paramCodigo_ISO_3166_ALPHA = paramCodigo_ISO_3166_ALPHA.Substring(0, 2)
            End If

            ' The stored code is upper-cased the same way at comparison time, so matching
            ' ignores case. Codes stored with uneven case, such as "As", "Is", "cOr" or "Min",
            ' match whatever case the caller uses.
            paramCodigo_ISO_3166_ALPHA = paramCodigo_ISO_3166_ALPHA.ToUpper

            ' This value is created before the length is checked, so even input that ends in Case
            ' Else makes one UnIdiomaVO.CreateNew call first. The loops replace it only on a
            ' match.
            Dim retornoObtenido As UnIdiomaVO = UnIdiomaVO.CreateNew
            ' This becomes True only inside the two loops, in the same step that replaces
            ' retornoObtenido, so the flag and the value never disagree.
            Dim hayElementoValido As Boolean = False

            ' The length after the locale trim picks the property to compare. Two characters
            ' search the two-letter code, and three characters search the three-letter code.
            Select Case paramCodigo_ISO_3166_ALPHA.Length
                ' Examples of the routing: "pt" and "pt-BR" both arrive as "PT" in Case 2, "por"
                ' arrives as "POR" in Case 3, and "port" has length 4 and goes to Case Else.
                Case 2
                    ' Because the loop reads the cache and not Me, a list reduced to the five
                    ' common languages still answers "de" with German.
                    For Each itemMiembroColDatos As UnIdiomaVO In campoListaDeTodaLaColeccion
                        ' An entry whose two-letter code is empty never matches, because the
                        ' searched text has exactly two characters. Exit For stops at the
                        ' first match, so if two entries shared a code, the one added earlier
                        ' would win.
                        If itemMiembroColDatos.Codigo_ISO_3166_ALPHA_2.ToUpper = paramCodigo_ISO_3166_ALPHA Then
                            ' The result is built with UnIdiomaVO.Create from the cached entry
                            ' rather than handing back the cached entry itself.
                            retornoObtenido = UnIdiomaVO.Create(itemMiembroColDatos)
                            hayElementoValido = True
                            ' Exit For leaves only this loop. Control then skips Case 3 and Case
                            ' Else and continues after End Select, where the flag selects the
                            ' copy.
                            Exit For
                        End If
                    Next
                ' Three-character input arrives here upper-cased, so "spa", "SPA" and "Spa" all
                ' compare as "SPA". A three-character locale-like value such as "e-s" is not
                ' trimmed and is compared as it stands.
                Case 3
                    ' The seven-character reserved code can never equal a three-character search,
                    ' so this loop never returns that entry.
                    For Each itemMiembroColDatos As UnIdiomaVO In campoListaDeTodaLaColeccion
                        ' Only Codigo_ISO_3166_ALPHA_3 is compared. A three-letter code held
                        ' in any other property of an entry is not found by this search.
                        If itemMiembroColDatos.Codigo_ISO_3166_ALPHA_3.ToUpper = paramCodigo_ISO_3166_ALPHA Then
                            ' As in Case 2, the result is built from the cached entry with
                            ' UnIdiomaVO.Create instead of returning the cached object.
                            retornoObtenido = UnIdiomaVO.Create(itemMiembroColDatos)
                            hayElementoValido = True
                            Exit For
                        End If
                    Next
                ' Any length other than two or three after the locale trim raises an exception
                ' rather than returning a not-found result. Blank input and unknown codes, by
                ' contrast, both return UnIdiomaVONothing. The input is never trimmed, so "e",
                ' "span" and " es " (four characters with the spaces) all land here.
                Case Else
                    ' This is assigned inside the Using block and thrown after it. The string
                    ' returned by ToString keeps its text after the StringWriter is disposed.
                    Dim mensaje As String
                    ' A StringWriter made with no arguments formats with the current culture, so
                    ' the composite formats in the WriteLine calls below follow the machine's
                    ' culture settings.
                    Using sw As New StringWriter
                        ' The message opens with four dashes and closes with "/ Eof", framing the
                        ' date, location, rule and received text between them.
                        sw.WriteLine("----")
                        ' Date.Now.ToString("F") gives local time in the full date and time
                        ' pattern of the current culture, so the message text varies with the
                        ' machine's culture and time zone.
                        sw.WriteLine("{0,-16} [{1}]", "Fecha local ", Date.Now.ToString("F"))
                        ' The module, type and method names come from reflection on this
                        ' method when the error is built.
                        sw.WriteLine("ERROR {0} > {1} > {2}", System.Reflection.MethodBase.GetCurrentMethod.Module.Name, System.Reflection.MethodBase.GetCurrentMethod.DeclaringType.Name, System.Reflection.MethodBase.GetCurrentMethod.Name)
                        ' The text names two or three characters, matching Case 2 and Case 3.
                        ' Input of five characters in locale form never reaches here, because it
                        ' has already been cut to two.
                        sw.WriteLine("El código _ALPHA_2 debe tener exactamente 2 o 3 caracteres.")
                        ' The brackets make leading and trailing spaces visible. For example, " es
                        ' " prints as "[ es ]", which shows why its length of 4 was rejected.
                        sw.WriteLine("Texto recibido: [{0}]", wrkCodigoParam)
                        sw.WriteLine("/ Eof")
                        sw.Flush()
                        ' ToString returns every line written so far, each ended by the writer's
                        ' line terminator, so the exception message spans several lines.
                        mensaje = (sw.ToString)
                    End Using
                    ' The second argument names the parameter, and ArgumentException reports
                    ' that name along with the multi-line text built above.
                    Throw New ArgumentException(mensaje, "paramCodigo_ISO_3166_ALPHA")
            End Select

            ' hayElementoValido, not retornoObtenido, decides the result. retornoObtenido
            ' starts as UnIdiomaVO.CreateNew(), and without this flag that empty object would
            ' be returned as if it were a match.
            If hayElementoValido Then
                ' This is the copy made by UnIdiomaVO.Create in whichever loop matched.
                retorno = retornoObtenido
            Else
                ' Well-formed but unknown codes end here. For example, "xx" and "zzz" have the
                ' right lengths, but no cached entry's code upper-cases to them.
                retorno = UnIdiomaVONothing.CreateNew()
            End If
        End If

        ' This is the single exit for the searching paths. Blank input and an empty cache return
        ' earlier, and a wrong length throws instead of reaching it.
        Return retorno
    End Function

    ''' <summary>
    ''' Exports the entries currently in the list, not the cache, so the row count follows the
    ''' last load: 487 rows after the full load and 5 after ZCargaColeccionMinima. An empty list
    ''' gives String.Empty with no header row.
    ''' </summary>
    Public Function ZToCsv() As String
        ' This stays String.Empty when the list has no entries, which is what callers receive in
        ' that case.
        Dim csv As String = String.Empty

        ' With no entries nothing is written, not even the header.
        If Me.Count > 0 Then
            ' The StringWriter gathers all the text in memory. Using disposes it after the
            ' finished string has been taken.
            Using oStringWriter As New StringWriter()
                'Añadimos las cabeceras
                oStringWriter.Write(UnIdiomaVO.ToCsvCabeceras)
                'Añadimos los elementos
                For Each registro In Me
                    ' Write adds no separator, so any line breaks between the header and the
                    ' records come from ToCsvCabeceras and ToCsvRegistro themselves.
                    oStringWriter.Write(registro.ToCsvRegistro)
                Next
                ' The StringWriter writes straight to its internal buffer, so ToString on the next
                ' line already sees all the text, with or without this Flush.
                oStringWriter.Flush()
                ' The result is the header followed by one record per list entry in list order.
                ' For example, after ZCargaColeccionMinima that is the header, then spa, eng, fre,
                ' ita and por.
                csv = oStringWriter.ToString()
            End Using
        End If
        ' Callers get the header and records as one string. Any separators come only from
        ' ToCsvCabeceras and ToCsvRegistro.
        Return csv
    End Function

End Class
