Option Strict On
Option Explicit On
Option Infer On

Imports System.IO

''' <summary>
''' A list of UnPaisVo entries that loads a short set of countries on construction and can be
''' switched to the full list. Lookups are by ISO alpha-2 or alpha-3 code. Because it is a List(Of
''' UnPaisVo), any caller can also change it with Add, Remove or Clear. The Serializable attribute
''' covers only this class; serialising an instance also needs UnPaisVo to be serialisable.
''' </summary>
<Serializable()>
Public Class UnPaisColeccion
   Inherits List(Of UnPaisVo)

#Region "Constructores"

   ''' <summary>
   ''' A new instance holds only the six entries of ZCargaColeccionMinima. The full list has to be
   ''' loaded explicitly with ZCargaColeccionTodaLa, which is Friend and so can only be called from
   ''' this assembly.
   ''' </summary>
   Public Sub New()
      ' The constructor loads only the short list, so on a fresh instance GetElementById("AF")
      ' returns the not-found result even though Afghanistan is in the full list. Code that needs
      ' every territory has to call ZCargaColeccionTodaLa after constructing, and that call
      ' replaces these six entries rather than adding to them.
      ZCargaColeccionMinima()
   End Sub

#End Region


#Region "Metodos PUBLICOS"

   ''' <summary>
   ''' Clears first, so calling it again, or after ZCargaColeccionTodaLa, replaces the contents and
   ''' does not append duplicates. Entries added by callers are lost as well.
   ''' </summary>
   Friend Sub ZCargaColeccionMinima()
      ' Without this Clear, switching between the two loaders would leave the six shared countries
      ' in the list twice.
      Clear()
      ' These six entries are repeated word for word in ZCargaColeccionTodaLa. An edit to Spain,
      ' the United Kingdom, France, Germany, Italy or the United States has to be made in both
      ' methods, or the minimal and full lists will describe the same code differently.
      Add(UnPaisVo.Create("ES", "ESP", "724", "España", "España", "Spain", "Espagne", "Madrid", ".es", "34", "Códigos obtenidos del idioma nativo (español): España"))
      ' The domain does not always follow the alpha-2 code. The United Kingdom is "GB" but ".uk",
      ' so the domain has to be read from this field and cannot be built from the code.
      Add(UnPaisVo.Create("GB", "GBR", "826", "Reino Unido de Gran Bretaña e Irlanda del Norte (el)", "Reino Unido", "United Kingdom", "Royaume-Uni", "Londres", ".uk", "44", "Debido a que para obtener los códigos ISO no se utilizan las palabras comunes de Reino y Unido, los códigos se han obtenido a partir del resto del nombre oficial."))
      ' The minimal list is neither alphabetical by code nor by name. ToCsv on a fresh instance
      ' writes the entries exactly as added here: ES, GB, FR, DE, IT, US.
      Add(UnPaisVo.Create("FR", "FRA", "250", "Francia", "Francia", "France", "France", "París", ".fr", "33", "Incluye la Isla Clipperton."))
      ' Names and notes are passed as raw text and can contain commas, periods, colons and
      ' apostrophes. The United Kingdom note has a comma, and the full list has official names
      ' such as "Bonaire, San Eustaquio y Saba". Any reader of the CSV export therefore depends on
      ' how ToCsvRegistro delimits fields, not on these values being comma-free.
      Add(UnPaisVo.Create("DE", "DEU", "276", "Alemania", "Alemania", "Germany", "Allemagne", "Berlín", ".de", "49", "Códigos obtenidos del idioma nativo (alemán): Deutschland. Códigos alfa usados por Alemania Occidental antes de la reunificación alemana en 1990."))
      ' "Sin Observaciones" marks an entry with no remarks. Every entry fills the notes field, so
      ' a test for an empty note never matches.
      Add(UnPaisVo.Create("IT", "ITA", "380", "Italia", "Italia", "Italy", "Italie", "Roma", ".it", "39", "Sin Observaciones"))
      ' Within the minimal list the United States is the only entry with dialling code "1". In the
      ' full list Canada and Puerto Rico store "1" as well, so code written against the short list
      ' cannot assume that dialling code is unique.
      Add(UnPaisVo.Create("US", "USA", "840", "Estados Unidos de América (los)", "Estados Unidos", "United States of America", "États-Unis d'Amérique", "Washington D. C.", ".us", "1", "Sin Observaciones"))
   End Sub

   ''' <summary>
   ''' Also clears first, so the result is exactly the list below. Entries are grouped mostly by
   ''' common Spanish name, not by code, and ToCsv writes them in this order.
   ''' </summary>
   Friend Sub ZCargaColeccionTodaLa()
      ' This Clear matters in practice because the constructor has already added the six minimal
      ' entries. Without it those six would stay at the front, and GetElementById, which returns
      ' the first match, would keep finding the earlier copies of ES, GB, FR, DE, IT and US.
      Clear()
      ' Every Create call here takes its arguments in this order: alpha-2 code, alpha-3 code,
      ' numeric code, official name (usually Spanish), common Spanish name, English name, French
      ' name, capital, internet domain, dialling code, notes. The numeric code is kept as a string
      ' so leading zeros survive; as an Integer, "004" would become 4.
      Add(UnPaisVo.Create("AF", "AFG", "004", "Afganistán", "Afganistán", "Afghanistan", "Afghanistan", "Kabul", ".af", "93", "Sin Observaciones"))
      ' Capital and dialling code may be empty strings, as here. Code that reads these fields has
      ' to accept "" and cannot expect a value for every territory.
      Add(UnPaisVo.Create("AX", "ALA", "248", "Åland, Islas", "Åland", "Åland Islands", "Îles Åland", "", ".ax", "", "Es una provincia autónoma de Finlandia."))
      ' Albania's numeric code "008" shows the leading zeros that the string type preserves.
      ' Alpha-2 "AL" and alpha-3 "ALB" are upper case, like every code in both loaders, which is
      ' what the upper-casing in GetElementById relies on.
      Add(UnPaisVo.Create("AL", "ALB", "008", "Albania", "Albania", "Albania", "Albanie", "Tirana", ".al", "355", "Sin Observaciones"))
      ' Germany comes between Albania and Andorra because the order follows the Spanish common
      ' name "Alemania", not the code "DE". Code that binary-searches this list by code would
      ' fail, since the codes are not sorted.
      Add(UnPaisVo.Create("DE", "DEU", "276", "Alemania", "Alemania", "Germany", "Allemagne", "Berlín", ".de", "49", "Códigos obtenidos del idioma nativo (alemán): Deutschland. Códigos alfa usados por Alemania Occidental antes de la reunificación alemana en 1990."))
      ' The capital field holds the Spanish form of the name, here "Andorra la Vieja". Comparing
      ' it against capitals in another language will not match.
      Add(UnPaisVo.Create("AD", "AND", "020", "Andorra", "Andorra", "Andorra", "Andorra", "Andorra la Vieja", ".ad", "376", "Sin Observaciones"))
      ' Angola uses the same text in all four name fields. Nothing in the data guarantees that the
      ' official, Spanish, English and French names differ.
      Add(UnPaisVo.Create("AO", "AGO", "024", "Angola", "Angola", "Angola", "Angola", "Luanda", ".ao", "244", "Sin Observaciones"))
      ' Dialling codes are text. Several territories store "1", a space and a three-digit group,
      ' for example "1 264", and that form would not survive conversion to a number.
      Add(UnPaisVo.Create("AI", "AIA", "660", "Anguila", "Anguila", "Anguilla", "Anguilla", "", ".ai", "1 264", "Sin Observaciones"))
      ' Antarctica has an empty capital but a dialling code, so the empty fields vary
      ' independently from one territory to another. Its French name carries the article "L'",
      ' which also puts an apostrophe inside a field value.
      Add(UnPaisVo.Create("AQ", "ATA", "010", "Antártida", "Antártida", "Antarctica", "L'Antarctique", "", ".aq", "672", "Cubre el territorio al sur del paralelo 60º sur. -Códigos obtenidos del nombre en francés: Antarctique"))
      ' Antigua and Barbuda stores "1 268", another dialling code in the spaced form. Stripping
      ' the space gives "1268", and converting that to a number would make it look like a
      ' four-digit code rather than "1" followed by a group.
      Add(UnPaisVo.Create("AG", "ATG", "028", "Antigua y Barbuda", "Antigua y Barbuda", "Antigua and Barbuda", "Antigua et Barbuda", "Saint John", ".ag", "1 268", "Sin Observaciones"))
      ' Saudi Arabia, code "SA", sits among the A entries because its Spanish common name starts
      ' with "Arabia". This is another case where list position does not follow the code.
      Add(UnPaisVo.Create("SA", "SAU", "682", "Arabia Saudita", "Arabia Saudita", "Saudi Arabia", "Arabie Saoudite", "Riad", ".sa", "966", "Sin Observaciones"))
      Add(UnPaisVo.Create("DZ", "DZA", "012", "Argelia", "Argelia", "Algeria", "Algérie", "Argel", ".dz", "213", "Códigos obtenidos del idioma nativo (cabilio): Dzayer"))
      Add(UnPaisVo.Create("AR", "ARG", "032", "Argentina", "Argentina", "Argentina", "Argentine", "Buenos Aires", ".ar", "54", "Sin Observaciones"))
      ' Armenia's French name includes the article ("L'Arménie"), while most other French names do
      ' not. A sort or match on the French-name field therefore sees a prefix on some entries and
      ' not on others.
      Add(UnPaisVo.Create("AM", "ARM", "051", "Armenia", "Armenia", "Armenia", "L'Arménie", "Ereván", ".am", "374", "Sin Observaciones"))
      Add(UnPaisVo.Create("AW", "ABW", "533", "Aruba", "Aruba", "Aruba", "Aruba", "", ".aw", "297", "Forma parte del Reino de los Países Bajos."))
      Add(UnPaisVo.Create("AU", "AUS", "036", "Australia", "Australia", "Australia", "Australie", "Canberra", ".au", "61", "Incluye las Islas Ashmore y Cartier y las Islas del Mar del Coral."))
      Add(UnPaisVo.Create("AT", "AUT", "040", "Austria", "Austria", "Austria", "Autriche", "Viena", ".at", "43", "Sin Observaciones"))
      Add(UnPaisVo.Create("AZ", "AZE", "031", "Azerbaiyán", "Azerbaiyán", "Azerbaijan", "L'Azerbaïdjan", "Bakú", ".az", "994", "Sin Observaciones"))
      ' The official-name field uses a trailing parenthesised article, here "Bahamas (las)", while
      ' the Spanish common name omits it. Searching by official name needs that exact form.
      Add(UnPaisVo.Create("BS", "BHS", "044", "Bahamas (las)", "Bahamas", "Bahamas", "Bahamas", "Nasáu", ".bs", "1 242", "Sin Observaciones"))
      Add(UnPaisVo.Create("BD", "BGD", "050", "Bangladesh", "Bangladés", "Bangladesh", "Bangladesh", "Daca", ".bd", "880", "Sin Observaciones"))
      Add(UnPaisVo.Create("BB", "BRB", "052", "Barbados", "Barbados", "Barbados", "Barbade", "Bridgetown", ".bb", "1 246", "Sin Observaciones"))
      ' Bahrain follows Barbados, although "Baréin" sorts before "Barbados". The Spanish-name
      ' grouping is approximate, so code that needs a strict order has to sort the entries itself.
      Add(UnPaisVo.Create("BH", "BHR", "048", "Bahrein", "Baréin", "Bahrain", "Bahreïn", "Manama", ".bh", "973", "Sin Observaciones"))
      Add(UnPaisVo.Create("BE", "BEL", "056", "Bélgica", "Bélgica", "Belgium", "Belgique", "Bruselas", ".be", "32", "Sin Observaciones"))
      Add(UnPaisVo.Create("BZ", "BLZ", "084", "Belice", "Belice", "Belize", "Belize", "Belmopán", ".bz", "501", "Sin Observaciones"))
      Add(UnPaisVo.Create("BJ", "BEN", "204", "Benin", "Benín", "Benin", "Bénin", "Porto-Novo", ".bj", "229", "Sin Observaciones"))
      Add(UnPaisVo.Create("BM", "BMU", "060", "Bermudas", "Bermudas", "Bermuda Islands", "Bermudes", "", ".bm", "1 441", "Sin Observaciones"))
      ' Official name "Belarús" and common name "Bielorrusia" differ here. A lookup on one field
      ' will not find the entry under the other spelling.
      Add(UnPaisVo.Create("BY", "BLR", "112", "Belarús", "Bielorrusia", "Belarus", "Biélorussie", "Minsk", ".by", "375", "El nombre oficial del país es Belarús, aunque tradicionalmente se le sigue denominando Bielorrusia."))
      Add(UnPaisVo.Create("BO", "BOL", "068", "Bolivia (Estado Plurinacional de)", "Bolivia", "Bolivia", "Bolivie", "Sucre", ".bo", "591", "Sin Observaciones"))
      ' This entry has empty English and French names and an empty dialling code, so the
      ' language-specific names can be blank as well.
      Add(UnPaisVo.Create("BQ", "BES", "535", "Bonaire, San Eustaquio y Saba", "Bonaire, San Eustaquio y Saba", "", "", "", ".bq", "", "Son tres municipios especiales que forman parte de los Países Bajos."))
      Add(UnPaisVo.Create("BA", "BIH", "070", "Bosnia y Herzegovina", "Bosnia y Herzegovina", "Bosnia and Herzegovina", "Bosnie-Herzégovine", "Sarajevo", ".ba", "387", "Sin Observaciones"))
      Add(UnPaisVo.Create("BW", "BWA", "072", "Botswana", "Botsuana", "Botswana", "Botswana", "Gaborone", ".bw", "267", "Sin Observaciones"))
      Add(UnPaisVo.Create("BR", "BRA", "076", "Brasil", "Brasil", "Brazil", "Brésil", "Brasilia", ".br", "55", "Sin Observaciones"))
      ' The official and common names differ ("Brunei Darussalam" and "Brunéi"), and so do the
      ' accents on the common names. Any name comparison has to decide how to treat diacritics.
      Add(UnPaisVo.Create("BN", "BRN", "096", "Brunei Darussalam", "Brunéi", "Brunei", "Brunei", "Bandar Seri Begawan", ".bn", "673", "Sin Observaciones"))
      Add(UnPaisVo.Create("BG", "BGR", "100", "Bulgaria", "Bulgaria", "Bulgaria", "Bulgarie", "Sofía", ".bg", "359", "Sin Observaciones"))
      Add(UnPaisVo.Create("BF", "BFA", "854", "Burkina Faso", "Burkina Faso", "Burkina Faso", "Burkina Faso", "Uagadugú", ".bf", "226", "Sin Observaciones"))
      Add(UnPaisVo.Create("BI", "BDI", "108", "Burundi", "Burundi", "Burundi", "Burundi", "Buyumbura", ".bi", "257", "Sin Observaciones"))
      ' Bhutan appears after Burundi because its Spanish common name is "Bután". Its French name
      ' also carries an article ("Le Bhoutan"), like Armenia's.
      Add(UnPaisVo.Create("BT", "BTN", "064", "Bhután", "Bután", "Bhutan", "Le Bhoutan", "Thimphu", ".bt", "975", "Sin Observaciones"))
      Add(UnPaisVo.Create("CV", "CPV", "132", "Cabo Verde", "Cabo Verde", "Cape Verde", "Cap-Vert", "Praia", ".cv", "238", "Sin Observaciones"))
      Add(UnPaisVo.Create("KH", "KHM", "116", "Camboya", "Camboya", "Cambodia", "Cambodge", "Nom Pen", ".kh", "855", "Códigos obtenidos del anterior nombre: Khmer Republic (República Jemer)"))
      Add(UnPaisVo.Create("CM", "CMR", "120", "Camerún", "Camerún", "Cameroon", "Cameroun", "Yaundé", ".cm", "237", "Sin Observaciones"))
      ' Dialling codes are not unique. "1" is stored for Canada, the United States and Puerto
      ' Rico, "7" for Kazakhstan and Russia, "44" for the United Kingdom and the Isle of Man, and
      ' "39" for Italy and the Vatican. A dialling code therefore cannot identify a single
      ' country.
      Add(UnPaisVo.Create("CA", "CAN", "124", "Canadá", "Canadá", "Canada", "Canada", "Ottawa", ".ca", "1", "Sin Observaciones"))
      ' Qatar is filed under C because its Spanish common name is "Catar", although the code is
      ' "QA" and the official name is "Qatar".
      Add(UnPaisVo.Create("QA", "QAT", "634", "Qatar", "Catar", "Qatar", "Qatar", "Doha", ".qa", "974", "Sin Observaciones"))
      Add(UnPaisVo.Create("TD", "TCD", "148", "Chad", "Chad", "Chad", "Tchad", "Yamena", ".td", "235", "Códigos obtenidos del nombre en francés: Tchad"))
      Add(UnPaisVo.Create("CL", "CHL", "152", "Chile", "Chile", "Chile", "Chili", "Santiago", ".cl", "56", "Sin Observaciones"))
      Add(UnPaisVo.Create("CN", "CHN", "156", "China", "China", "China", "Chine", "Pekín", ".cn", "86", "Sin Observaciones"))
      Add(UnPaisVo.Create("CY", "CYP", "196", "Chipre", "Chipre", "Cyprus", "Chypre", "Nicosia", ".cy", "357", "Sin Observaciones"))
      Add(UnPaisVo.Create("CO", "COL", "170", "Colombia", "Colombia", "Colombia", "Colombie", "Bogotá", ".co", "57", "Sin Observaciones"))
      Add(UnPaisVo.Create("KM", "COM", "174", "Comoras (las)", "Comoras", "Comoros", "Comores", "Moroni", ".km", "269", "Códigos obtenidos del idioma nativo (comorense): Komori"))
      ' The two Koreas differ only inside the parentheses of the official name. The common names
      ' "Corea del Norte" and "Corea del Sur" are the readable way to tell them apart.
      Add(UnPaisVo.Create("KP", "PRK", "408", "Corea (la República Popular Democrática de)", "Corea del Norte", "North Korea", "Corée du Nord", "Pionyang", ".kp", "850", "Sin Observaciones"))
      Add(UnPaisVo.Create("KR", "KOR", "410", "Corea (la República de)", "Corea del Sur", "South Korea", "Corée du Sud", "Seúl", ".kr", "82", "Sin Observaciones"))
      ' The official-name field holds the French form here, so that column is not always in
      ' Spanish.
      Add(UnPaisVo.Create("CI", "CIV", "384", "Côte d'Ivoire", "Costa de Marfil", "Ivory Coast", "Côte-d'Ivoire", "Yamusukro", ".ci", "225", "Nombre oficial en la ISO en francés."))
      Add(UnPaisVo.Create("CR", "CRI", "188", "Costa Rica", "Costa Rica", "Costa Rica", "Costa Rica", "San José", ".cr", "506", "Nombre oficial en la ISO en español."))
      Add(UnPaisVo.Create("HR", "HRV", "191", "Croacia", "Croacia", "Croatia", "Croatie", "Zagreb", ".hr", "385", "Códigos obtenidos del idioma nativo (croata): Hrvatska"))
      Add(UnPaisVo.Create("CU", "CUB", "192", "Cuba", "Cuba", "Cuba", "Cuba", "La Habana", ".cu", "53", "Sin Observaciones"))
      ' Curaçao stores the four-digit dialling code "5999" with no space. Dialling-code strings
      ' range from one digit ("1", "7") up to forms such as this one and "1 264", so code must not
      ' assume a fixed length or format.
      Add(UnPaisVo.Create("CW", "CUW", "531", "Curaçao", "Curazao", "Curaçao", "Curaçao", "", ".cw", "5999", "Forma parte del Reino de los Países Bajos."))
      Add(UnPaisVo.Create("DK", "DNK", "208", "Dinamarca", "Dinamarca", "Denmark", "Danemark", "Copenhague", ".dk", "45", "Sin Observaciones"))
      Add(UnPaisVo.Create("DM", "DMA", "212", "Dominica", "Dominica", "Dominica", "Dominique", "Roseau", ".dm", "1 767", "Sin Observaciones"))
      Add(UnPaisVo.Create("EC", "ECU", "218", "Ecuador", "Ecuador", "Ecuador", "Equateur", "Quito", ".ec", "593", "Sin Observaciones"))
      Add(UnPaisVo.Create("EG", "EGY", "818", "Egipto", "Egipto", "Egypt", "Egypte", "El Cairo", ".eg", "20", "Sin Observaciones"))
      Add(UnPaisVo.Create("SV", "SLV", "222", "El Salvador", "El Salvador", "El Salvador", "El Salvador", "San Salvador", ".sv", "503", "Nombre oficial en la ISO en español."))
      Add(UnPaisVo.Create("AE", "ARE", "784", "Emiratos Árabes Unidos (los)", "Emiratos Árabes Unidos", "United Arab Emirates", "Emirats Arabes Unis", "Abu Dabi", ".ae", "971", "Sin Observaciones"))
      Add(UnPaisVo.Create("ER", "ERI", "232", "Eritrea", "Eritrea", "Eritrea", "Erythrée", "Asmara", ".er", "291", "Sin Observaciones"))
      Add(UnPaisVo.Create("SK", "SVK", "703", "Eslovaquia", "Eslovaquia", "Slovakia", "Slovaquie", "Bratislava", ".sk", "421", "Sin Observaciones"))
      Add(UnPaisVo.Create("SI", "SVN", "705", "Eslovenia", "Eslovenia", "Slovenia", "Slovénie", "Liubliana", ".si", "386", "Sin Observaciones"))
      ' Spain is repeated here from the minimal list, filed under E. Its position in the full
      ' export differs from its first place in the minimal export.
      Add(UnPaisVo.Create("ES", "ESP", "724", "España", "España", "Spain", "Espagne", "Madrid", ".es", "34", "Códigos obtenidos del idioma nativo (español): España"))
      ' The United States also sits under E ("Estados Unidos") in this list, whereas it is last in
      ' the minimal list.
      Add(UnPaisVo.Create("US", "USA", "840", "Estados Unidos de América (los)", "Estados Unidos", "United States of America", "États-Unis d'Amérique", "Washington D. C.", ".us", "1", "Sin Observaciones"))
      Add(UnPaisVo.Create("EE", "EST", "233", "Estonia", "Estonia", "Estonia", "L'Estonie", "Tallin", ".ee", "372", "Códigos obtenidos del idioma nativo (estonio): Eesti"))
      Add(UnPaisVo.Create("ET", "ETH", "231", "Etiopía", "Etiopía", "Ethiopia", "Ethiopie", "Adís Abeba", ".et", "251", "Sin Observaciones"))
      Add(UnPaisVo.Create("PH", "PHL", "608", "Filipinas (las)", "Filipinas", "Philippines", "Philippines", "Manila", ".ph", "63", "Sin Observaciones"))
      Add(UnPaisVo.Create("FI", "FIN", "246", "Finlandia", "Finlandia", "Finland", "Finlande", "Helsinki", ".fi", "358", "Sin Observaciones"))
      Add(UnPaisVo.Create("FJ", "FJI", "242", "Fiji", "Fiyi", "Fiji", "Fidji", "Suva", ".fj", "679", "Sin Observaciones"))
      Add(UnPaisVo.Create("FR", "FRA", "250", "Francia", "Francia", "France", "France", "París", ".fr", "33", "Incluye la Isla Clipperton."))
      Add(UnPaisVo.Create("GA", "GAB", "266", "Gabón", "Gabón", "Gabon", "Gabon", "Libreville", ".ga", "241", "Sin Observaciones"))
      Add(UnPaisVo.Create("GM", "GMB", "270", "Gambia (la)", "Gambia", "Gambia", "Gambie", "Banjul", ".gm", "220", "Sin Observaciones"))
      Add(UnPaisVo.Create("GE", "GEO", "268", "Georgia", "Georgia", "Georgia", "Géorgie", "Tiflis", ".ge", "995", "Sin Observaciones"))
      Add(UnPaisVo.Create("GH", "GHA", "288", "Ghana", "Ghana", "Ghana", "Ghana", "Accra", ".gh", "233", "Sin Observaciones"))
      ' Gibraltar has no capital but does have a dialling code, so an empty capital does not mean
      ' the other optional fields are empty too.
      Add(UnPaisVo.Create("GI", "GIB", "292", "Gibraltar", "Gibraltar", "Gibraltar", "Gibraltar", "", ".gi", "350", "Pertenece al Reino Unido."))
      Add(UnPaisVo.Create("GD", "GRD", "308", "Granada", "Granada", "Grenada", "Grenade", "Saint George", ".gd", "1 473", "Sin Observaciones"))
      Add(UnPaisVo.Create("GR", "GRC", "300", "Grecia", "Grecia", "Greece", "Grèce", "Atenas", ".gr", "30", "Sin Observaciones"))
      Add(UnPaisVo.Create("GL", "GRL", "304", "Groenlandia", "Groenlandia", "Greenland", "Groenland", "", ".gl", "299", "Pertenece al Reino de Dinamarca."))
      ' Guadeloupe leaves both capital and dialling code empty. Its official name is in French,
      ' the same case as Côte d'Ivoire.
      Add(UnPaisVo.Create("GP", "GLP", "312", "Guadeloupe", "Guadalupe", "Guadeloupe", "Guadeloupe", "", ".gp", "", "Departamento de ultramar francés. Nombre oficial en la ISO en francés."))
      Add(UnPaisVo.Create("GU", "GUM", "316", "Guam", "Guam", "Guam", "Guam", "", ".gu", "1 671", "Territorio no incorporado de los Estados Unidos."))
      Add(UnPaisVo.Create("GT", "GTM", "320", "Guatemala", "Guatemala", "Guatemala", "Guatemala", "Guatemala", ".gt", "502", "Sin Observaciones"))
      Add(UnPaisVo.Create("GF", "GUF", "254", "Guayana Francesa", "Guayana Francesa", "French Guiana", "Guyane française", "", ".gf", "", "Departamento de ultramar francés. - Códigos obtenidos del nombre en francés: Guyane française"))
      Add(UnPaisVo.Create("GG", "GGY", "831", "Guernsey", "Guernsey", "Guernsey", "Guernesey", "", ".gg", "", "Una dependencia de la Corona británica."))
      Add(UnPaisVo.Create("GN", "GIN", "324", "Guinea", "Guinea", "Guinea", "Guinée", "Conakri", ".gn", "224", "Sin Observaciones"))
      Add(UnPaisVo.Create("GW", "GNB", "624", "Guinea Bissau", "Guinea-Bisáu", "Guinea-Bissau", "Guinée-Bissau", "Bisáu", ".gw", "245", "Sin Observaciones"))
      Add(UnPaisVo.Create("GQ", "GNQ", "226", "Guinea Ecuatorial", "Guinea Ecuatorial", "Equatorial Guinea", "Guinée Equatoriale", "Malabo", ".gq", "240", "Códigos obtenidos del nombre en francés: Guinée équatoriale"))
      Add(UnPaisVo.Create("GY", "GUY", "328", "Guyana", "Guyana", "Guyana", "Guyane", "Georgetown", ".gy", "592", "Sin Observaciones"))
      Add(UnPaisVo.Create("HT", "HTI", "332", "Haití", "Haití", "Haiti", "Haïti", "Puerto Príncipe", ".ht", "509", "Sin Observaciones"))
      Add(UnPaisVo.Create("HN", "HND", "340", "Honduras", "Honduras", "Honduras", "Honduras", "Tegucigalpa", ".hn", "504", "Sin Observaciones"))
      Add(UnPaisVo.Create("HK", "HKG", "344", "Hong Kong", "Hong Kong", "Hong Kong", "Hong Kong", "", ".hk", "852", "Región administrativa especial de China."))
      Add(UnPaisVo.Create("HU", "HUN", "348", "Hungría", "Hungría", "Hungary", "Hongrie", "Budapest", ".hu", "36", "Sin Observaciones"))
      Add(UnPaisVo.Create("IN", "IND", "356", "India", "India", "India", "Inde", "Nueva Delhi", ".in", "91", "Sin Observaciones"))
      Add(UnPaisVo.Create("ID", "IDN", "360", "Indonesia", "Indonesia", "Indonesia", "Indonésie", "Yakarta", ".id", "62", "Sin Observaciones"))
      Add(UnPaisVo.Create("IQ", "IRQ", "368", "Iraq", "Irak", "Iraq", "Irak", "Bagdad", ".iq", "964", "Sin Observaciones"))
      Add(UnPaisVo.Create("IR", "IRN", "364", "Irán (República Islámica de)", "Irán", "Iran", "Iran", "Teherán", ".ir", "98", "Sin Observaciones"))
      Add(UnPaisVo.Create("IE", "IRL", "372", "Irlanda", "Irlanda", "Ireland", "Irlande", "Dublín", ".ie", "353", "Sin Observaciones"))
      ' Bouvet Island stores the English form in the French-name field as well. The French-name
      ' column can therefore repeat the English name.
      Add(UnPaisVo.Create("BV", "BVT", "074", "Bouvet, Isla", "Isla Bouvet", "Bouvet Island", "Bouvet Island", "", ".bv", "", "Pertenece a Noruega."))
      ' The Isle of Man stores "44", as the United Kingdom does. Because GB comes later in this
      ' list, code that maps a dialling code to a country by scanning from the start would reach
      ' the Isle of Man first.
      Add(UnPaisVo.Create("IM", "IMN", "833", "Isla de Man", "Isla de Man", "Isle of Man", "Ile de Man", "", ".im", "44", "Una dependencia de la Corona británica."))
      Add(UnPaisVo.Create("CX", "CXR", "162", "Navidad, Isla de", "Isla de Navidad", "Christmas Island", "Christmas Island", "", ".cx", "61", "Pertenece a Australia."))
      Add(UnPaisVo.Create("IS", "ISL", "352", "Islandia", "Islandia", "Iceland", "Islande", "Reikiavik", ".is", "354", "Códigos obtenidos del idioma nativo (islandés): Ísland"))
      Add(UnPaisVo.Create("KY", "CYM", "136", "Caimán, (las) Islas", "Islas Caimán", "Cayman Islands", "Iles Caïmans", "", ".ky", "1 345", "Sin Observaciones"))
      Add(UnPaisVo.Create("CC", "CCK", "166", "Cocos / Keeling, (las) Islas", "Islas Cocos", "Cocos (Keeling) Islands", "Cocos (Keeling", "", ".cc", "61", "Pertenecen a Australia."))
      Add(UnPaisVo.Create("CK", "COK", "184", "Cook, (las) Islas", "Islas Cook", "Cook Islands", "Iles Cook", "", ".ck", "682", "Sin Observaciones"))
      Add(UnPaisVo.Create("FO", "FRO", "234", "Feroe, (las) Islas", "Islas Feroe", "Faroe Islands", "Iles Féro", "", ".fo", "298", "Pertenecen al Reino de Dinamarca."))
      Add(UnPaisVo.Create("GS", "SGS", "239", "Georgia del Sur (la) y las Islas Sandwich del Sur", "Islas Georgias del Sur y Sandwich del Sur", "South Georgia and the South Sandwich Islands", "Géorgie du Sud et les Îles Sandwich du Sud", "", ".gs", "", "Sin Observaciones"))
      Add(UnPaisVo.Create("HM", "HMD", "334", "Heard (Isla) e Islas McDonald", "Islas Heard y McDonald", "Heard Island and McDonald Islands", "Les îles Heard et McDonald", "", ".hm", "", "Pertenecen a Australia."))
      Add(UnPaisVo.Create("FK", "FLK", "238", "Malvinas [Falkland], (las) Islas", "Islas Malvinas (Falkland)", "Falkland Islands (Malvinas)", "Iles Falkland (Malvinas", "", ".fk", "500", "Códigos obtenidos del nombre en (inglés): Falkland"))
      Add(UnPaisVo.Create("MP", "MNP", "580", "Marianas del Norte, (las) Islas", "Islas Marianas del Norte", "Northern Mariana Islands", "Iles Mariannes du Nord", "", ".mp", "1 670", "Territorio no incorporado de los Estados Unidos."))
      Add(UnPaisVo.Create("MH", "MHL", "584", "Marshall, (las) Islas", "Islas Marshall", "Marshall Islands", "Iles Marshall", "Majuro", ".mh", "692", "Sin Observaciones"))
      Add(UnPaisVo.Create("PN", "PCN", "612", "Pitcairn", "Islas Pitcairn", "Pitcairn Islands", "Iles Pitcairn", "", ".pn", "870", "Sin Observaciones"))
      Add(UnPaisVo.Create("SB", "SLB", "090", "Salomón, Islas", "Islas Salomón", "Solomon Islands", "Iles Salomon", "Honiara", ".sb", "677", "Códigos obtenidos de su anterior nombre: British Solomon Islands"))
      Add(UnPaisVo.Create("TC", "TCA", "796", "Turcas y Caicos, (las) Islas", "Islas Turcas y Caicos", "Turks and Caicos Islands", "Iles Turques et Caïques", "", ".tc", "1 649", "Sin Observaciones"))
      Add(UnPaisVo.Create("UM", "UMI", "581", "Islas Ultramarinas Menores de los Estados Unidos (las)", "Islas Ultramarinas Menores de los Estados Unidos", "United States Minor Outlying Islands", "États-Unis Îles mineures éloignées", "", ".um", "", "Comprende nueve áreas insulares menores de los Estados Unidos: Arrecife Kingman, Atolón Johnston, Atolón Palmyra, Isla Baker, Isla Howland, Isla Jarvis, Islas Midway, Isla de Navaza e Isla Wake."))
      Add(UnPaisVo.Create("VG", "VGB", "092", "Vírgenes británicas, Islas", "Islas Vírgenes Británicas", "Virgin Islands", "Iles Vierges", "", ".vg", "1 284", "Sin Observaciones"))
      Add(UnPaisVo.Create("VI", "VIR", "850", "Vírgenes de los Estados Unidos, Islas", "Islas Vírgenes Americanas", "United States Virgin Islands", "Îles Vierges américaines", "", ".vi", "1 340", "Territorio no incorporado de los Estados Unidos."))
      Add(UnPaisVo.Create("IL", "ISR", "376", "Israel", "Israel", "Israel", "Israël", "Jerusalén", ".il", "972", "Sin Observaciones"))
      Add(UnPaisVo.Create("IT", "ITA", "380", "Italia", "Italia", "Italy", "Italie", "Roma", ".it", "39", "Sin Observaciones"))
      Add(UnPaisVo.Create("JP", "JPN", "392", "Japón", "Japón", "Japan", "Japon", "Tokio", ".jp", "81", "Sin Observaciones"))
      Add(UnPaisVo.Create("JE", "JEY", "832", "Jersey", "Jersey", "Jersey", "Maillot", "", ".je", "", "Una dependencia de la Corona británica."))
      Add(UnPaisVo.Create("JO", "JOR", "400", "Jordania", "Jordania", "Jordan", "Jordan", "Amán", ".jo", "962", "Sin Observaciones"))
      ' Kazakhstan stores dialling code "7", which it shares with Russia further down. That is one
      ' of the shared codes listed at Canada's entry.
      Add(UnPaisVo.Create("KZ", "KAZ", "398", "Kazajstán", "Kazajistán", "Kazakhstan", "Le Kazakhstan", "Astaná", ".kz", "7", "Sin Observaciones"))
      Add(UnPaisVo.Create("KE", "KEN", "404", "Kenya", "Kenia", "Kenya", "Kenya", "Nairobi", ".ke", "254", "Sin Observaciones"))
      Add(UnPaisVo.Create("KG", "KGZ", "417", "Kirguistán", "Kirguistán", "Kyrgyzstan", "Kirghizstan", "Biskek", ".kg", "996", "Sin Observaciones"))
      Add(UnPaisVo.Create("KI", "KIR", "296", "Kiribati", "Kiribati", "Kiribati", "Kiribati", "Tarawa", ".ki", "686", "Sin Observaciones"))
      Add(UnPaisVo.Create("KW", "KWT", "414", "Kuwait", "Kuwait", "Kuwait", "Koweït", "Kuwait City", ".kw", "965", "Sin Observaciones"))
      Add(UnPaisVo.Create("LA", "LAO", "418", "Lao, (la) República Democrática Popular", "Laos", "Laos", "Laos", "Vientián", ".la", "856", "Sin Observaciones"))
      Add(UnPaisVo.Create("LS", "LSO", "426", "Lesotho", "Lesoto", "Lesotho", "Lesotho", "Maseru", ".ls", "266", "Sin Observaciones"))
      Add(UnPaisVo.Create("LV", "LVA", "428", "Letonia", "Letonia", "Latvia", "La Lettonie", "Riga", ".lv", "371", "Sin Observaciones"))
      Add(UnPaisVo.Create("LB", "LBN", "422", "Líbano", "Líbano", "Lebanon", "Liban", "Beirut", ".lb", "961", "Sin Observaciones"))
      Add(UnPaisVo.Create("LR", "LBR", "430", "Liberia", "Liberia", "Liberia", "Liberia", "Monrovia", ".lr", "231", "Sin Observaciones"))
      Add(UnPaisVo.Create("LY", "LBY", "434", "Libia", "Libia", "Libya", "Libye", "Trípoli", ".ly", "218", "Sin Observaciones"))
      Add(UnPaisVo.Create("LI", "LIE", "438", "Liechtenstein", "Liechtenstein", "Liechtenstein", "Liechtenstein", "Vaduz", ".li", "423", "Sin Observaciones"))
      Add(UnPaisVo.Create("LT", "LTU", "440", "Lituania", "Lituania", "Lithuania", "La Lituanie", "Vilna", ".lt", "370", "Sin Observaciones"))
      ' Luxembourg's capital is stored with the same text as the country name. Singapore, Monaco
      ' and others do the same, so capital and name fields can hold identical strings.
      Add(UnPaisVo.Create("LU", "LUX", "442", "Luxemburgo", "Luxemburgo", "Luxembourg", "Luxembourg", "Luxemburgo", ".lu", "352", "Sin Observaciones"))
      Add(UnPaisVo.Create("MO", "MAC", "446", "Macao", "Macao", "Macao", "Macao", "", ".mo", "853", "Región administrativa especial de China."))
      ' The English name "Macedonia" differs from the Spanish "Macedonia del Norte". Name fields
      ' in different languages need not correspond word for word.
      Add(UnPaisVo.Create("MK", "MKD", "807", "Macedonia del Norte", "Macedonia del Norte", "Macedonia", "Macédoine", "Skopie", ".mk", "389", "Ver: Disputa sobre el nombre de Macedonia - Códigos obtenidos del idioma nativo (macedonio): Makedonija"))
      Add(UnPaisVo.Create("MG", "MDG", "450", "Madagascar", "Madagascar", "Madagascar", "Madagascar", "Antananarivo", ".mg", "261", "Sin Observaciones"))
      Add(UnPaisVo.Create("MY", "MYS", "458", "Malasia", "Malasia", "Malaysia", "Malaisie", "Kuala Lumpur", ".my", "60", "Sin Observaciones"))
      Add(UnPaisVo.Create("MW", "MWI", "454", "Malawi", "Malaui", "Malawi", "Malawi", "Lilongüe", ".mw", "265", "Sin Observaciones"))
      Add(UnPaisVo.Create("MV", "MDV", "462", "Maldivas", "Maldivas", "Maldives", "Maldives", "Malé", ".mv", "960", "Sin Observaciones"))
      Add(UnPaisVo.Create("ML", "MLI", "466", "Malí", "Malí", "Mali", "Mali", "Bamako", ".ml", "223", "Sin Observaciones"))
      Add(UnPaisVo.Create("MT", "MLT", "470", "Malta", "Malta", "Malta", "Malte", "La Valeta", ".mt", "356", "Sin Observaciones"))
      Add(UnPaisVo.Create("MA", "MAR", "504", "Marruecos", "Marruecos", "Morocco", "Maroc", "Rabat", ".ma", "212", "Códigos obtenidos del nombre en francés: Maroc"))
      Add(UnPaisVo.Create("MQ", "MTQ", "474", "Martinique", "Martinica", "Martinique", "Martinique", "", ".mq", "", "Departamento de ultramar francés. Nombre oficial en la ISO en francés."))
      Add(UnPaisVo.Create("MU", "MUS", "480", "Mauricio", "Mauricio", "Mauritius", "Iles Maurice", "Port Louis", ".mu", "230", "Sin Observaciones"))
      Add(UnPaisVo.Create("MR", "MRT", "478", "Mauritania", "Mauritania", "Mauritania", "Mauritanie", "Nuakchot", ".mr", "222", "Sin Observaciones"))
      ' Mayotte stores "262" and has an empty capital. Being an overseas department, as Réunion
      ' is, does not mean the dialling code is also left empty.
      Add(UnPaisVo.Create("YT", "MYT", "175", "Mayotte", "Mayotte", "Mayotte", "Mayotte", "", ".yt", "262", "Departamento de ultramar francés."))
      Add(UnPaisVo.Create("MX", "MEX", "484", "México", "México", "Mexico", "Mexique", "México", ".mx", "52", "Sin Observaciones"))
      Add(UnPaisVo.Create("FM", "FSM", "583", "Micronesia (Estados Federados de)", "Micronesia", "Micronesia", "Micronésie", "Palikir", ".fm", "691", "Sin Observaciones"))
      Add(UnPaisVo.Create("MD", "MDA", "498", "Moldova (la República de)", "Moldavia", "Moldova", "Moldavie", "Chisináu", ".md", "373", "Sin Observaciones"))
      Add(UnPaisVo.Create("MC", "MCO", "492", "Mónaco", "Mónaco", "Monaco", "Monaco", "Mónaco", ".mc", "377", "Sin Observaciones"))
      Add(UnPaisVo.Create("MN", "MNG", "496", "Mongolia", "Mongolia", "Mongolia", "Mongolie", "Ulán Bator", ".mn", "976", "Sin Observaciones"))
      Add(UnPaisVo.Create("ME", "MNE", "499", "Montenegro", "Montenegro", "Montenegro", "Monténégro", "Podgorica", ".me", "382", "Sin Observaciones"))
      Add(UnPaisVo.Create("MS", "MSR", "500", "Montserrat", "Montserrat", "Montserrat", "Montserrat", "", ".ms", "1 664", "Sin Observaciones"))
      Add(UnPaisVo.Create("MZ", "MOZ", "508", "Mozambique", "Mozambique", "Mozambique", "Mozambique", "Maputo", ".mz", "258", "Sin Observaciones"))
      ' The Spanish common name "Birmania" differs from the official "Myanmar", so a search by
      ' common name has to use "Birmania".
      Add(UnPaisVo.Create("MM", "MMR", "104", "Myanmar", "Birmania", "Myanmar", "Myanmar", "Naipyidó", ".mm", "95", "Anteriormente conocida como Birmania."))
      Add(UnPaisVo.Create("NA", "NAM", "516", "Namibia", "Namibia", "Namibia", "Namibie", "Windhoek", ".na", "264", "Sin Observaciones"))
      Add(UnPaisVo.Create("NR", "NRU", "520", "Nauru", "Nauru", "Nauru", "Nauru", "Yaren", ".nr", "674", "Sin Observaciones"))
      Add(UnPaisVo.Create("NP", "NPL", "524", "Nepal", "Nepal", "Nepal", "Népal", "Katmandú", ".np", "977", "Sin Observaciones"))
      Add(UnPaisVo.Create("NI", "NIC", "558", "Nicaragua", "Nicaragua", "Nicaragua", "Nicaragua", "Managua", ".ni", "505", "Sin Observaciones"))
      Add(UnPaisVo.Create("NE", "NER", "562", "Níger (el)", "Níger", "Niger", "Niger", "Niamey", ".ne", "227", "Sin Observaciones"))
      Add(UnPaisVo.Create("NG", "NGA", "566", "Nigeria", "Nigeria", "Nigeria", "Nigeria", "Abuya", ".ng", "234", "Sin Observaciones"))
      Add(UnPaisVo.Create("NU", "NIU", "570", "Niue", "Niue", "Niue", "Niou", "", ".nu", "683", "Asociado a Nueva Zelanda."))
      Add(UnPaisVo.Create("NF", "NFK", "574", "Norfolk, Isla", "Isla Norfolk", "Norfolk Island", "Île de Norfolk", "", ".nf", "", "Pertenece a Australia."))
      Add(UnPaisVo.Create("NO", "NOR", "578", "Noruega", "Noruega", "Norway", "Norvège", "Oslo", ".no", "47", "Sin Observaciones"))
      Add(UnPaisVo.Create("NC", "NCL", "540", "Nueva Caledonia", "Nueva Caledonia", "New Caledonia", "Nouvelle-Calédonie", "", ".nc", "687", "Sin Observaciones"))
      Add(UnPaisVo.Create("NZ", "NZL", "554", "Nueva Zelandia", "Nueva Zelanda", "New Zealand", "Nouvelle-Zélande", "Wellington", ".nz", "64", "Sin Observaciones"))
      Add(UnPaisVo.Create("OM", "OMN", "512", "Omán", "Omán", "Oman", "Oman", "Mascate", ".om", "968", "Sin Observaciones"))
      Add(UnPaisVo.Create("NL", "NLD", "528", "Países Bajos (los)", "Países Bajos", "Netherlands", "Pays-Bas", "Ámsterdam", ".nl", "31", "Forma parte del Reino de los Países Bajos."))
      Add(UnPaisVo.Create("PK", "PAK", "586", "Pakistán", "Pakistán", "Pakistan", "Pakistan", "Islamabad", ".pk", "92", "Sin Observaciones"))
      Add(UnPaisVo.Create("PW", "PLW", "585", "Palau", "Palaos", "Palau", "Palau", "Melekeok", ".pw", "680", "Sin Observaciones"))
      ' Palestine has a capital but an empty dialling code. Empty fields do not follow any single
      ' rule across entries.
      Add(UnPaisVo.Create("PS", "PSE", "275", "Palestina, Estado de", "Palestina", "Palestine", "La Palestine", "Jerusalén Este", ".ps", "", "Comprende los territorios de Cisjordania y Franja de Gaza."))
      Add(UnPaisVo.Create("PA", "PAN", "591", "Panamá", "Panamá", "Panama", "Panama", "Panamá", ".pa", "507", "Sin Observaciones"))
      Add(UnPaisVo.Create("PG", "PNG", "598", "Papua Nueva Guinea", "Papúa Nueva Guinea", "Papua New Guinea", "Papouasie-Nouvelle-Guinée", "Puerto Moresby", ".pg", "675", "Sin Observaciones"))
      Add(UnPaisVo.Create("PY", "PRY", "600", "Paraguay", "Paraguay", "Paraguay", "Paraguay", "Asunción", ".py", "595", "Sin Observaciones"))
      Add(UnPaisVo.Create("PE", "PER", "604", "Perú", "Perú", "Peru", "Pérou", "Lima", ".pe", "51", "Sin Observaciones"))
      Add(UnPaisVo.Create("PF", "PYF", "258", "Polinesia Francesa", "Polinesia Francesa", "French Polynesia", "Polynésie française", "", ".pf", "689", "Códigos obtenidos del nombre en francés: Polynésie française"))
      Add(UnPaisVo.Create("PL", "POL", "616", "Polonia", "Polonia", "Poland", "Pologne", "Varsovia", ".pl", "48", "Sin Observaciones"))
      Add(UnPaisVo.Create("PT", "PRT", "620", "Portugal", "Portugal", "Portugal", "Portugal", "Lisboa", ".pt", "351", "Sin Observaciones"))
      ' Puerto Rico stores "1" and an empty capital. Its official name is in Spanish, as the note
      ' says.
      Add(UnPaisVo.Create("PR", "PRI", "630", "Puerto Rico", "Puerto Rico", "Puerto Rico", "Porto Rico", "", ".pr", "1", "Territorio no incorporado de los Estados Unidos. Nombre oficial en la ISO en español."))
      ' The United Kingdom is filed under R because of "Reino Unido", which places it after the
      ' Isle of Man, which shares dialling code "44".
      Add(UnPaisVo.Create("GB", "GBR", "826", "Reino Unido de Gran Bretaña e Irlanda del Norte (el)", "Reino Unido", "United Kingdom", "Royaume-Uni", "Londres", ".uk", "44", "Debido a que para obtener los códigos ISO no se utilizan las palabras comunes de Reino y Unido, los códigos se han obtenido a partir del resto del nombre oficial."))
      ' Here the Spanish common name is a different designation from the official name, not a
      ' shortened form of it.
      Add(UnPaisVo.Create("EH", "ESH", "732", "Sahara Occidental", "República Árabe Saharaui Democrática", "Western Sahara", "Sahara Occidental", "", ".eh", "", "Nombre provisional. Anterior nombre en la ISO: Sahara español - Códigos obtenidos del anterior nombre en español"))
      Add(UnPaisVo.Create("CF", "CAF", "140", "República Centroafricana (la)", "República Centroafricana", "Central African Republic", "République Centrafricaine", "Bangui", ".cf", "236", "Sin Observaciones"))
      ' The Czech Republic sits under R because its common name is "República Checa", while the
      ' official name is "Chequia". Name-based grouping follows the common-name field.
      Add(UnPaisVo.Create("CZ", "CZE", "203", "Chequia", "República Checa", "Czech Republic", "République Tchèque", "Praga", ".cz", "420", "Sin Observaciones"))
      Add(UnPaisVo.Create("CG", "COG", "178", "Congo (el)", "República del Congo", "Republic of the Congo", "République du Congo", "Brazzaville", ".cg", "242", "Sin Observaciones"))
      Add(UnPaisVo.Create("CD", "COD", "180", "Congo (la República Democrática del)", "República Democrática del Congo", "Democratic Republic of the Congo", "République démocratique du Congo", "Kinsasa", ".cd", "243", "Sin Observaciones"))
      ' The Dominican Republic stores "1 809", another spaced dialling code beginning with "1".
      Add(UnPaisVo.Create("DO", "DOM", "214", "Dominicana, (la) República", "República Dominicana", "Dominican Republic", "République Dominicaine", "Santo Domingo", ".do", "1 809", "Sin Observaciones"))
      Add(UnPaisVo.Create("RE", "REU", "638", "Reunión", "Reunión", "Réunion", "Réunion", "", ".re", "", "Departamento de ultramar francés."))
      Add(UnPaisVo.Create("RW", "RWA", "646", "Rwanda", "Ruanda", "Rwanda", "Rwanda", "Kigali", ".rw", "250", "Sin Observaciones"))
      Add(UnPaisVo.Create("RO", "ROU", "642", "Rumania", "Rumania", "Romania", "Roumanie", "Bucarest", ".ro", "40", "Sin Observaciones"))
      ' Russia repeats dialling code "7" from Kazakhstan. A first-match scan by dialling code
      ' would return Kazakhstan, which comes earlier.
      Add(UnPaisVo.Create("RU", "RUS", "643", "Rusia, (la) Federación de", "Rusia", "Russia", "La Russie", "Moscú", ".ru", "7", "Sin Observaciones"))
      Add(UnPaisVo.Create("WS", "WSM", "882", "Samoa", "Samoa", "Samoa", "Samoa", "Apia", ".ws", "685", "Códigos obtenidos del anterior nombre: Western Samoa (Samoa Occidental)"))
      Add(UnPaisVo.Create("AS", "ASM", "016", "Samoa Americana", "Samoa Americana", "American Samoa", "Les Samoa américaines", "", ".as", "1 684", "Territorio no incorporado de los Estados Unidos."))
      ' The domain is not unique either: ".gp" is stored for Guadeloupe, Saint Barthélemy and
      ' Saint Martin, so it cannot serve as a lookup key.
      Add(UnPaisVo.Create("BL", "BLM", "652", "Saint Barthélemy", "San Bartolomé", "Saint Barthélemy", "Saint-Barthélemy", "", ".gp", "590", "Colectividad de ultramar francesa. Nombre oficial en la ISO en francés."))
      Add(UnPaisVo.Create("KN", "KNA", "659", "Saint Kitts y Nevis", "San Cristóbal y Nieves", "Saint Kitts and Nevis", "Saint Kitts et Nevis", "Basseterre", ".kn", "1 869", "Sin Observaciones"))
      Add(UnPaisVo.Create("SM", "SMR", "674", "San Marino", "San Marino", "San Marino", "San Marino", "San Marino", ".sm", "378", "Sin Observaciones"))
      ' Saint Martin stores domain ".gp" and dialling code "1 599". Neither field can act as a
      ' unique key.
      Add(UnPaisVo.Create("MF", "MAF", "663", "Saint Martin (parte francesa)", "San Martín", "Saint Martin (French part)", "Saint-Martin (partie française)", "", ".gp", "1 599", "Colectividad de ultramar francesa. Nombre oficial en la ISO en francés."))
      Add(UnPaisVo.Create("PM", "SPM", "666", "San Pedro y Miquelón", "San Pedro y Miquelón", "Saint Pierre and Miquelon", "Saint-Pierre-et-Miquelon", "", ".pm", "508", "Colectividad de ultramar francesa."))
      Add(UnPaisVo.Create("VC", "VCT", "670", "San Vicente y las Granadinas", "San Vicente y las Granadinas", "Saint Vincent and the Grenadines", "Saint-Vincent et Grenadines", "Kingstown", ".vc", "1 784", "Sin Observaciones"))
      Add(UnPaisVo.Create("SH", "SHN", "654", "Santa Helena, Ascensión y Tristán de Acuña", "Santa Elena, Ascensión y Tristán de Acuña", "Ascensión y Tristán de Acuña", "Ascensión y Tristan de Acuña", "", ".sh", "290", "Sin Observaciones"))
      Add(UnPaisVo.Create("LC", "LCA", "662", "Santa Lucía", "Santa Lucía", "Saint Lucia", "Sainte-Lucie", "Castries", ".lc", "1 758", "Sin Observaciones"))
      Add(UnPaisVo.Create("ST", "STP", "678", "Santo Tomé y Príncipe", "Santo Tomé y Príncipe", "Sao Tome and Principe", "Sao Tomé et Principe", "Santo Tomé", ".st", "239", "Sin Observaciones"))
      Add(UnPaisVo.Create("SN", "SEN", "686", "Senegal", "Senegal", "Senegal", "Sénégal", "Dakar", ".sn", "221", "Sin Observaciones"))
      Add(UnPaisVo.Create("RS", "SRB", "688", "Serbia", "Serbia", "Serbia", "Serbie", "Belgrado", ".rs", "381", "Códigos obtenidos de su nombre oficial: República de Serbia, en inglés."))
      Add(UnPaisVo.Create("SC", "SYC", "690", "Seychelles", "Seychelles", "Seychelles", "Les Seychelles", "Victoria", ".sc", "248", "Sin Observaciones"))
      Add(UnPaisVo.Create("SL", "SLE", "694", "Sierra leona", "Sierra Leona", "Sierra Leone", "Sierra Leone", "Freetown", ".sl", "232", "Sin Observaciones"))
      Add(UnPaisVo.Create("SG", "SGP", "702", "Singapur", "Singapur", "Singapore", "Singapour", "Singapur", ".sg", "65", "Sin Observaciones"))
      ' Sint Maarten's Spanish common name "San Martín" is the same as Saint Martin's. The
      ' common-name field is not unique either, so only the ISO codes distinguish the two.
      Add(UnPaisVo.Create("SX", "SXM", "534", "Sint Maarten (parte neerlandesa)", "San Martín", "Sint Maarten", "Saint-Martin", "", ".sx", "1 721", "Forma parte del Reino de los Países Bajos. - Nombre oficial en neerlandés."))
      Add(UnPaisVo.Create("SY", "SYR", "760", "República Árabe Siria", "Siria", "Syria", "Syrie", "Damasco", ".sy", "963", "Sin Observaciones"))
      Add(UnPaisVo.Create("SO", "SOM", "706", "Somalia", "Somalia", "Somalia", "Somalie", "Mogadiscio", ".so", "252", "Sin Observaciones"))
      Add(UnPaisVo.Create("LK", "LKA", "144", "Sri Lanka", "Sri Lanka", "Sri Lanka", "Sri Lanka", "Sri Jayawardenapura Kotte", ".lk", "94", "Sin Observaciones"))
      Add(UnPaisVo.Create("SZ", "SWZ", "748", "Swazilandia", "Suazilandia", "Swaziland", "Swaziland", "Mbabane", ".sz", "268", "Sin Observaciones"))
      Add(UnPaisVo.Create("ZA", "ZAF", "710", "Sudáfrica", "Sudáfrica", "South Africa", "Afrique du Sud", "Pretoria", ".za", "27", "Códigos obtenidos del nombre en neerlandés: Zuid-Afrika"))
      Add(UnPaisVo.Create("SD", "SDN", "729", "Sudán (el)", "Sudán", "Sudan", "Soudan", "Jartum", ".sd", "249", "Sin Observaciones"))
      ' South Sudan is the only entry with an empty domain.
      Add(UnPaisVo.Create("SS", "SSD", "728", "Sudán del Sur", "Sudán del Sur", "South Sudan", "Soudan du Sud", "Yuba", "", "211", "Sin Observaciones"))
      Add(UnPaisVo.Create("SE", "SWE", "752", "Suecia", "Suecia", "Sweden", "Suède", "Estocolmo", ".se", "46", "Sin Observaciones"))
      Add(UnPaisVo.Create("CH", "CHE", "756", "Suiza", "Suiza", "Switzerland", "Suisse", "Berna", ".ch", "41", "Códigos obtenidos del nombre en latín: Confoederatio Helvetica"))
      Add(UnPaisVo.Create("SR", "SUR", "740", "Suriname", "Surinam", "Suriname", "Surinam", "Paramaribo", ".sr", "597", "Sin Observaciones"))
      Add(UnPaisVo.Create("SJ", "SJM", "744", "Svalbard y Jan Mayen", "Svalbard y Jan Mayen", "Svalbard and Jan Mayen", "Svalbard et Jan Mayen", "", ".sj", "", "Comprende dos territorios árticos de Noruega: Svalbard y Jan Mayen."))
      Add(UnPaisVo.Create("TH", "THA", "764", "Tailandia", "Tailandia", "Thailand", "Thaïlande", "Bangkok", ".th", "66", "Sin Observaciones"))
      ' Taiwan's official and common names differ in their parentheses. Matching either name has
      ' to use the stored text exactly.
      Add(UnPaisVo.Create("TW", "TWN", "158", "Taiwán (Provincia de China)", "Taiwán (República de China)", "Taiwan", "Taiwan", "Taipéi", ".tw", "886", "Cubre la jurisdicción actual de la República de China (Taiwán), excepto Kinmen e Islas Matsu. - La ONU considera a Taiwán como una provincia de China, debido a su estatus político."))
      Add(UnPaisVo.Create("TZ", "TZA", "834", "Tanzania, República Unida de", "Tanzania", "Tanzania", "Tanzanie", "Dodoma", ".tz", "255", "Sin Observaciones"))
      Add(UnPaisVo.Create("TJ", "TJK", "762", "Tayikistán", "Tayikistán", "Tajikistan", "Le Tadjikistan", "Dusambé", ".tj", "992", "Sin Observaciones"))
      Add(UnPaisVo.Create("IO", "IOT", "086", "Territorio Británico del Océano Índico (el)", "Territorio Británico del Océano Índico", "British Indian Ocean Territory", "Territoire britannique de l'océan Indien", "", ".io", "", "Sin Observaciones"))
      Add(UnPaisVo.Create("TF", "ATF", "260", "Tierras Australes Francesas (las)", "Tierras Australes y Antárticas Francesas", "French Southern Territories", "Terres australes françaises", "", ".tf", "", "Comprende las tierras australes y antárticas francesas excepto la parte incluida en la Antártida conocida como Tierra Adelia. - Códigos obtenidos del nombre en francés: Terres australes françaises."))
      ' East Timor's official name is in Portuguese, so the official-name field can be in Spanish,
      ' French, Dutch or Portuguese.
      Add(UnPaisVo.Create("TL", "TLS", "626", "Timor-Leste", "Timor Oriental", "East Timor", "Timor-Oriental", "Dili", ".tl", "670", "Nombre oficial en la ISO en portugués."))
      Add(UnPaisVo.Create("TG", "TGO", "768", "Togo", "Togo", "Togo", "Togo", "Lomé", ".tg", "228", "Sin Observaciones"))
      Add(UnPaisVo.Create("TK", "TKL", "772", "Tokelau", "Tokelau", "Tokelau", "Tokélaou", "", ".tk", "690", "Sin Observaciones"))
      Add(UnPaisVo.Create("TO", "TON", "776", "Tonga", "Tonga", "Tonga", "Tonga", "Nukualofa", ".to", "676", "Sin Observaciones"))
      Add(UnPaisVo.Create("TT", "TTO", "780", "Trinidad y Tobago", "Trinidad y Tobago", "Trinidad and Tobago", "Trinidad et Tobago", "Puerto España", ".tt", "1 868", "Sin Observaciones"))
      Add(UnPaisVo.Create("TN", "TUN", "788", "Túnez", "Túnez", "Tunisia", "Tunisie", "Túnez", ".tn", "216", "Sin Observaciones"))
      Add(UnPaisVo.Create("TM", "TKM", "795", "Turkmenistán", "Turkmenistán", "Turkmenistan", "Le Turkménistan", "Asjabad", ".tm", "993", "Sin Observaciones"))
      Add(UnPaisVo.Create("TR", "TUR", "792", "Turquía", "Turquía", "Turkey", "Turquie", "Ankara", ".tr", "90", "Sin Observaciones"))
      Add(UnPaisVo.Create("TV", "TUV", "798", "Tuvalu", "Tuvalu", "Tuvalu", "Tuvalu", "Funafuti", ".tv", "688", "Sin Observaciones"))
      Add(UnPaisVo.Create("UA", "UKR", "804", "Ucrania", "Ucrania", "Ukraine", "L'Ukraine", "Kiev", ".ua", "380", "Sin Observaciones"))
      Add(UnPaisVo.Create("UG", "UGA", "800", "Uganda", "Uganda", "Uganda", "Ouganda", "Kampala", ".ug", "256", "Sin Observaciones"))
      Add(UnPaisVo.Create("UY", "URY", "858", "Uruguay", "Uruguay", "Uruguay", "Uruguay", "Montevideo", ".uy", "598", "Sin Observaciones"))
      Add(UnPaisVo.Create("UZ", "UZB", "860", "Uzbekistán", "Uzbekistán", "Uzbekistan", "L'Ouzbékistan", "Taskent", ".uz", "998", "Sin Observaciones"))
      Add(UnPaisVo.Create("VU", "VUT", "548", "Vanuatu", "Vanuatu", "Vanuatu", "Vanuatu", "Port Vila", ".vu", "678", "Sin Observaciones"))
      ' The Vatican stores "39", shared with Italy, which appears earlier in the list.
      Add(UnPaisVo.Create("VA", "VAT", "336", "Santa Sede (la)", "Ciudad del Vaticano", "Vatican City State", "Cité du Vatican", "Vaticano", ".va", "39", "La Santa Sede es la representante diplomática del Estado de la Ciudad del Vaticano ante la ONU y otros países y organismos internacionales, aunque jurídicamente se trata de entes distintos. Los códigos ISO se asignan a la Santa Sede como representante de este Estado, pero se refieren al territorio del Estado de la Ciudad del Vaticano."))
      Add(UnPaisVo.Create("VE", "VEN", "862", "Venezuela (República Bolivariana de)", "Venezuela", "Venezuela", "Venezuela", "Caracas", ".ve", "58", "Sin Observaciones"))
      Add(UnPaisVo.Create("VN", "VNM", "704", "Viet Nam", "Vietnam", "Vietnam", "Vietnam", "Hanói", ".vn", "84", "Sin Observaciones"))
      Add(UnPaisVo.Create("WF", "WLF", "876", "Wallis y Futuna", "Wallis y Futuna", "Wallis and Futuna", "Wallis et Futuna", "", ".wf", "681", "Colectividad de ultramar francesa."))
      Add(UnPaisVo.Create("YE", "YEM", "887", "Yemen", "Yemen", "Yemen", "Yémen", "Saná", ".ye", "967", "Sin Observaciones"))
      ' Djibouti comes near the end, under Y for "Yibuti", although its code is "DJ". The last
      ' entries of the export are ordered by Spanish spelling.
      Add(UnPaisVo.Create("DJ", "DJI", "262", "Djibouti", "Yibuti", "Djibouti", "Djibouti", "Yibuti", ".dj", "253", "Sin Observaciones"))
      Add(UnPaisVo.Create("ZM", "ZMB", "894", "Zambia", "Zambia", "Zambia", "Zambie", "Lusaka", ".zm", "260", "Sin Observaciones"))
      ' This is the last entry added, so Zimbabwe is the final record written by ToCsv after a
      ' full load.
      Add(UnPaisVo.Create("ZW", "ZWE", "716", "Zimbabwe", "Zimbabue", "Zimbabwe", "Zimbabwe", "Harare", ".zw", "263", "Sin Observaciones"))
   End Sub

   ''' <summary>
   ''' Finds an entry by ISO 3166 alpha-2 or alpha-3 code, chosen by the length of the argument: two
   ''' characters search alpha-2, three search alpha-3.
   ''' </summary>
   Public Function GetElementById(ByVal paramCodigo_ISO_3166_ALPHA As String) As UnPaisVo
      ' The blank check must come before ToUpperInvariant, because calling it on Nothing would
      ' throw NullReferenceException. Null, "" and whitespace-only input such as "  " all take
      ' this branch.
      If String.IsNullOrWhiteSpace(paramCodigo_ISO_3166_ALPHA) Then
         ' Blank input returns the same kind of result as an unknown code, so a caller cannot tell
         ' a missing argument from a failed lookup.
         Return UnPaisVoNothing.CreateNew
      End If
      ' The loaders store the codes in upper case, so this lets "es" find "ES".
      paramCodigo_ISO_3166_ALPHA = paramCodigo_ISO_3166_ALPHA.ToUpperInvariant

      ' This check runs before the length is validated, so on an empty list a code of any length,
      ' even four characters, returns UnPaisVoNothing.CreateNew instead of throwing
      ' ArgumentException.
      If Me.Count = 0 Then
         ' Trace: on an empty list, "XYZW" returns here. On a loaded list the same argument
         ' reaches Case Else and throws ArgumentException.
         Return UnPaisVoNothing.CreateNew
      End If

      ' This initial value never reaches the caller. The final If returns rdo only when the flag
      ' is True, and in that case rdo has already been replaced by the copy of the match.
      Dim rdo As UnPaisVo = UnPaisVo.CreateNew
      ' A separate flag is needed because rdo starts as a real object, not Nothing, so testing rdo
      ' cannot show whether a match was found.
      Dim resultado_ecnontrado As Boolean = False

      ' The length is taken without trimming, so " es" counts as three characters and is compared
      ' against alpha-3 codes, which fails. The caller has to remove surrounding spaces.
      Dim numero_de_caracteres As Integer = paramCodigo_ISO_3166_ALPHA.Length
      ' The length after upper-casing picks the field. For example, "esp" becomes "ESP", whose
      ' length of 3 selects the alpha-3 search, and "gb" becomes "GB", whose length of 2 selects
      ' the alpha-2 search.
      Select Case numero_de_caracteres

         ' Each call is a linear scan from the start, so after ZCargaColeccionTodaLa an unknown
         ' code compares against every entry before failing.
         Case 2
            For Each item As UnPaisVo In Me
               ' The argument has been upper-cased but the stored value has not. An entry added by
               ' a caller with a lower-case code, such as "xx", would never match.
               If item.Codigo_ISO_3166_ALPHA_2 = paramCodigo_ISO_3166_ALPHA Then
                  ' The caller receives what UnPaisVo.Create(item) builds from the matching entry,
                  ' not the list element reference itself.
                  rdo = UnPaisVo.Create(item)
                  ' The flag is set together with rdo, so the final If sees a match even when the
                  ' copy produced by Create looks like an empty record.
                  resultado_ecnontrado = True
                  ' The first match in list order wins, and later entries with the same code are
                  ' never reached.
                  Exit For
               End If
            Next

         ' Only the alpha-3 field is compared here. A three-digit numeric code such as "724" is
         ' taken as an alpha-3 code and comes back as not found; it does not match Spain.
         Case 3
            ' The alpha-3 branch uses the same first-match scan over the list as the alpha-2
            ' branch, only against a different field.
            For Each item As UnPaisVo In Me
               ' Trace: "deu" becomes "DEU" and matches Germany's entry. On a fresh instance that
               ' entry is the fourth one; after a full load it is found fourth as well, after AF,
               ' AX and AL.
               If item.Codigo_ISO_3166_ALPHA_3 = paramCodigo_ISO_3166_ALPHA Then
                  ' As in the alpha-2 branch, the caller receives what UnPaisVo.Create builds from
                  ' the entry, not the element stored in the list.
                  rdo = UnPaisVo.Create(item)
                  resultado_ecnontrado = True
                  Exit For
               End If
            Next

         ' Any other length, including a single letter, throws here. Blank input never gets this
         ' far because it returns at the top.
         Case Else
            ' Trace: "E" has length 1 and "ESPA" has length 4, so both throw here on a loaded
            ' list. The parameter name is passed as the second argument, which ArgumentException
            ' exposes as ParamName.
            Throw New ArgumentException("El código _ALPHA_2 debe tener exactamente 2 o 3 caracteres", "paramCodigo_ISO_3166_ALPHA")
      End Select

      ' Blank input, an empty list and an unknown code all return UnPaisVoNothing.CreateNew, so
      ' the result alone does not show which of the three happened. Only a length other than 2 or
      ' 3 on a non-empty list is reported, and that is done by an exception.
      If resultado_ecnontrado Then
         ' Reached only when the flag was set inside one of the two loops.
         Return rdo
      Else
         ' An unknown two- or three-letter code lands here, for example "ZZ" or "ZZZ" on a loaded
         ' list.
         Return UnPaisVoNothing.CreateNew
      End If
   End Function

   ''' <summary>
   ''' Builds the whole export in memory as one string: a header from UnPaisVo.ToCsvCabeceras, then
   ''' one record per entry in the current list order.
   ''' </summary>
   Public Function ToCsv() As String
      ' Starting from String.Empty is what gives an empty collection an empty result, since the
      ' Using block below is skipped.
      Dim rdo As String = String.Empty
      ' An empty collection yields String.Empty, without even the header line. A non-empty one
      ' yields the header followed by one record per entry, in list order.
      If Me.Count > 0 Then
         ' StringWriter accumulates text in memory, so the size of the returned string grows with
         ' the number of entries. The Using block disposes the writer on every exit path,
         ' including an exception thrown by ToCsvRegistro.
         Using sw As StringWriter = New StringWriter
            ' ToCsvCabeceras is called on the type, not on an entry, so the header text does not
            ' depend on any list item.
            sw.Write(UnPaisVo.ToCsvCabeceras)

            ' Enumerating a List(Of T) throws InvalidOperationException if the list is changed
            ' during the loop. The collection must not be modified, for example by calling one of
            ' the loaders, while ToCsv runs.
            For Each item As UnPaisVo In Me
               ' Write adds no separator between pieces, so every line ending in the CSV text has
               ' to come from the strings returned by ToCsvCabeceras and ToCsvRegistro.
               sw.Write(item.ToCsvRegistro)
            Next

            ' Everything written so far is already in the writer's in-memory buffer, which
            ' ToString reads next.
            sw.Flush()
            ' The text is taken inside the Using block, before the writer is disposed.
            rdo = sw.ToString
         End Using
      End If
      ' The result is either String.Empty or the header followed by every record. No partial
      ' result is returned, because an exception inside the loop leaves this method before it gets
      ' here.
      Return rdo
   End Function
#End Region

End Class
