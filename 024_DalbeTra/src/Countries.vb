''' <summary>
''' Builds a list of Country objects from a built-in table of country names with two-letter and
''' three-letter codes, then looks them up by position or by name. The constructor copies the table
''' into _countries in table order, so the indexes used by CountryName follow that order, and
''' GetNumCountries and CountriesList expose that same list. GetCountry matches names without regard
''' to case or spaces, scanning from the start of the list. Neither the table nor the list is
''' Shared, so each instance builds its own.
''' </summary>
Public Class Countries
    ''' <summary>
    ''' A plain value holder used only to seed the table below. Its constructor fills the three
    ''' public fields in argument order: name, two-letter code, three-letter code.
    ''' </summary>
    Public Structure StrCountryCode
        Public Sub New(country_name As String,
                       country_code_d2 As String,
                       country_code_d3 As String)
            name = country_name
            code_d2 = country_code_d2
            code_d3 = country_code_d3
        End Sub
        Public name As String
        Public code_d2 As String
        Public code_d3 As String
    End Structure

    ''' <summary>
    ''' An instance field, so every Countries object creates its own copy of this table. Entries run
    ''' alphabetically by name. Codes are not unique: Great Britain and United Kingdom both carry
    ''' GB/GBR, Holy See and Vatican both carry VA/VAT, and East Timor and Timor Leste both carry
    ''' TL/TLS. A code can therefore point at more than one entry, while the names stay distinct,
    ''' and names are what GetCountry matches on.
    ''' </summary>
    Dim CountryCodes As StrCountryCode() = {
        New StrCountryCode("Afghanistan", "AF", "AFG"),
        New StrCountryCode("Albania", "AL", "ALB"),
        New StrCountryCode("Algeria", "DZ", "DZA"),
        New StrCountryCode("American Samoa", "AS", "ASM"),
        New StrCountryCode("Andorra", "AD", "AND"),
        New StrCountryCode("Angola", "AO", "AGO"),
        New StrCountryCode("Anguilla", "AI", "AIA"),
        New StrCountryCode("Antarctica", "AQ", "ATA"),
        New StrCountryCode("Antigua and Barbuda", "AG", "ATG"),
        New StrCountryCode("Argentina", "AR", "ARG"),
        New StrCountryCode("Armenia", "AM", "ARM"),
        New StrCountryCode("Aruba", "AW", "ABW"),
        New StrCountryCode("Australia", "AU", "AUS"),
        New StrCountryCode("Austria", "AT", "AUT"),
        New StrCountryCode("Azerbaijan", "AZ", "AZE"),
        New StrCountryCode("Bahamas", "BS", "BHS"),
        New StrCountryCode("Bahrain", "BH", "BHR"),
        New StrCountryCode("Bangladesh", "BD", "BGD"),
        New StrCountryCode("Barbados", "BB", "BRB"),
        New StrCountryCode("Belarus", "BY", "BLR"),
        New StrCountryCode("Belgium", "BE", "BEL"),
        New StrCountryCode("Belize", "BZ", "BLZ"),
        New StrCountryCode("Benin", "BJ", "BEN"),
        New StrCountryCode("Bermuda", "BM", "BMU"),
        New StrCountryCode("Bhutan", "BT", "BTN"),
        New StrCountryCode("Bolivia", "BO", "BOL"),
        New StrCountryCode("Bosnia", "BA", "BIH"),
        New StrCountryCode("Botswana", "BW", "BWA"),
        New StrCountryCode("Brazil", "BR", "BRA"),
        New StrCountryCode("Brunei", "BN", "BRN"),
        New StrCountryCode("Bulgaria", "BG", "BGR"),
        New StrCountryCode("Burkina Faso", "BF", "BFA"),
        New StrCountryCode("Burundi", "BI", "BDI"),
        New StrCountryCode("Cambodia", "KH", "KHM"),
        New StrCountryCode("Cameroon", "CM", "CMR"),
        New StrCountryCode("Canada", "CA", "CAN"),
        New StrCountryCode("Cape Verde", "CV", "CPV"),
        New StrCountryCode("Cayman Islands", "KY", "CYM"),
        New StrCountryCode("Central African Republic", "CF", "CAF"),
        New StrCountryCode("Chad", "TD", "TCD"),
        New StrCountryCode("Chile", "CL", "CHL"),
        New StrCountryCode("China", "CN", "CHN"),
        New StrCountryCode("Christmas Island", "CX", "CXR"),
        New StrCountryCode("Cocos Islands", "CC", "CCK"),
        New StrCountryCode("Colombia", "CO", "COL"),
        New StrCountryCode("Comoros", "KM", "COM"),
        New StrCountryCode("Congo", "CG", "COG"),
        New StrCountryCode("Cook Islands", "CK", "COK"),
        New StrCountryCode("Costa Rica", "CR", "CRI"),
        New StrCountryCode("Croatia", "HR", "HRV"),
        New StrCountryCode("Cuba", "CU", "CUB"),
        New StrCountryCode("Cyprus", "CY", "CYP"),
        New StrCountryCode("Czech Republic", "CZ", "CZE"),
        New StrCountryCode("Denmark", "DK", "DNK"),
        New StrCountryCode("Djibouti", "DJ", "DJI"),
        New StrCountryCode("Dominica", "DM", "DMA"),
        New StrCountryCode("Dominican Republic", "DO", "DOM"),
        New StrCountryCode("East Timor", "TL", "TLS"),
        New StrCountryCode("Ecuador", "EC", "ECU"),
        New StrCountryCode("Egypt", "EG", "EGY"),
        New StrCountryCode("El Salvador", "SV", "SLV"),
        New StrCountryCode("Equatorial Guinea", "GQ", "GNQ"),
        New StrCountryCode("Eritrea", "ER", "ERI"),
        New StrCountryCode("Estonia", "EE", "EST"),
        New StrCountryCode("Ethiopia", "ET", "ETH"),
        New StrCountryCode("Falkland Islands", "FK", "FLK"),
        New StrCountryCode("Faroe Islands", "FO", "FRO"),
        New StrCountryCode("Fiji", "FJ", "FJI"),
        New StrCountryCode("Finland", "FI", "FIN"),
        New StrCountryCode("France", "FR", "FRA"),
        New StrCountryCode("French Guiana", "GF", "GUF"),
        New StrCountryCode("French Polynesia", "PF", "PYF"),
        New StrCountryCode("French Southern Territories", "TF", "ATF"),
        New StrCountryCode("Gabon", "GA", "GAB"),
        New StrCountryCode("Gambia", "GM", "GMB"),
        New StrCountryCode("Georgia", "GE", "GEO"),
        New StrCountryCode("Germany", "DE", "DEU"),
        New StrCountryCode("Ghana", "GH", "GHA"),
        New StrCountryCode("Gibraltar", "GI", "GIB"),
        New StrCountryCode("Great Britain", "GB", "GBR"),
        New StrCountryCode("Greece", "GR", "GRC"),
        New StrCountryCode("Greenland", "GL", "GRL"),
        New StrCountryCode("Grenada", "GD", "GRD"),
        New StrCountryCode("Guadeloupe", "GP", "GLP"),
        New StrCountryCode("Guam", "GU", "GUM"),
        New StrCountryCode("Guatemala", "GT", "GTM"),
        New StrCountryCode("Guinea", "GN", "GIN"),
        New StrCountryCode("Guinea Bissau", "GW", "GNB"),
        New StrCountryCode("Guyana", "GY", "GUY"),
        New StrCountryCode("Haiti", "HT", "HTI"),
        New StrCountryCode("Holy See", "VA", "VAT"),
        New StrCountryCode("Honduras", "HN", "HND"),
        New StrCountryCode("Hong Kong", "HK", "HKG"),
        New StrCountryCode("Hungary", "HU", "HUN"),
        New StrCountryCode("Iceland", "IS", "ISL"),
        New StrCountryCode("India", "IN", "IND"),
        New StrCountryCode("Indonesia", "ID", "IDN"),
        New StrCountryCode("Iran", "IR", "IRN"),
        New StrCountryCode("Iraq", "IQ", "IRQ"),
        New StrCountryCode("Ireland", "IE", "IRL"),
        New StrCountryCode("Israel", "IL", "ISR"),
        New StrCountryCode("Italy", "IT", "ITA"),
        New StrCountryCode("Ivory Coast", "CI", "CIV"),
        New StrCountryCode("Jamaica", "JM", "JAM"),
        New StrCountryCode("Japan", "JP", "JPN"),
        New StrCountryCode("Jordan", "JO", "JOR"),
        New StrCountryCode("Kazakhstan", "KZ", "KAZ"),
        New StrCountryCode("Kenya", "KE", "KEN"),
        New StrCountryCode("Kiribati", "KI", "KIR"),
        New StrCountryCode("Kosovo", "XK", "UNK"),
        New StrCountryCode("Kuwait", "KW", "KWT"),
        New StrCountryCode("Kyrgyzstan", "KG", "KGZ"),
        New StrCountryCode("Lao", "LA", "LAO"),
        New StrCountryCode("Latvia", "LV", "LVA"),
        New StrCountryCode("Lebanon", "LB", "LBN"),
        New StrCountryCode("Lesotho", "LS", "LSO"),
        New StrCountryCode("Liberia", "LR", "LBR"),
        New StrCountryCode("Libya", "LY", "LBY"),
        New StrCountryCode("Liechtenstein", "LI", "LIE"),
        New StrCountryCode("Lithuania", "LT", "LTU"),
        New StrCountryCode("Luxembourg", "LU", "LUX"),
        New StrCountryCode("Macau", "MO", "MAC"),
        New StrCountryCode("Macedonia", "MK", "MKD"),
        New StrCountryCode("Madagascar", "MG", "MDG"),
        New StrCountryCode("Malawi", "MW", "MWI"),
        New StrCountryCode("Malaysia", "MY", "MYS"),
        New StrCountryCode("Maldives", "MV", "MDV"),
        New StrCountryCode("Mali", "ML", "MLI"),
        New StrCountryCode("Malta", "MT", "MLT"),
        New StrCountryCode("Marshall Islands", "MH", "MHL"),
        New StrCountryCode("Martinique", "MQ", "MTQ"),
        New StrCountryCode("Mauritania", "MR", "MRT"),
        New StrCountryCode("Mauritius", "MU", "MUS"),
        New StrCountryCode("Mayotte", "YT", "MYT"),
        New StrCountryCode("Mexico", "MX", "MEX"),
        New StrCountryCode("Micronesia", "FM", "FSM"),
        New StrCountryCode("Moldova", "MD", "MDA"),
        New StrCountryCode("Monaco", "MC", "MCO"),
        New StrCountryCode("Mongolia", "MN", "MNG"),
        New StrCountryCode("Montenegro", "ME", "MNE"),
        New StrCountryCode("Montserrat", "MS", "MSR"),
        New StrCountryCode("Morocco", "MA", "MAR"),
        New StrCountryCode("Mozambique", "MZ", "MOZ"),
        New StrCountryCode("Myanmar", "MM", "MMR"),
        New StrCountryCode("Namibia", "NA", "NAM"),
        New StrCountryCode("Nauru", "NR", "NRU"),
        New StrCountryCode("Nepal", "NP", "NPL"),
        New StrCountryCode("Netherlands", "NL", "NLD"),
        New StrCountryCode("Netherlands Antilles", "AN", "ANT"),
        New StrCountryCode("New Caledonia", "NC", "NCL"),
        New StrCountryCode("New Zealand", "NZ", "NZL"),
        New StrCountryCode("Nicaragua", "NI", "NIC"),
        New StrCountryCode("Niger", "NE", "NER"),
        New StrCountryCode("Nigeria", "NG", "NGA"),
        New StrCountryCode("Niue", "NU", "NIU"),
        New StrCountryCode("North Korea", "KP", "PRK"),
        New StrCountryCode("Northern Mariana Islands", "MP", "MNP"),
        New StrCountryCode("Norway", "NO", "NOR"),
        New StrCountryCode("Oman", "OM", "OMN"),
        New StrCountryCode("Pakistan", "PK", "PAK"),
        New StrCountryCode("Palau", "PW", "PLW"),
        New StrCountryCode("Palestinia", "PS", "PSE"),
        New StrCountryCode("Panama", "PA", "PAN"),
        New StrCountryCode("Papua New Guinea", "PG", "PNG"),
        New StrCountryCode("Paraguay", "PY", "PRY"),
        New StrCountryCode("Peru", "PE", "PER"),
        New StrCountryCode("Philippines", "PH", "PHL"),
        New StrCountryCode("Pitcairn Island", "PN", "PCN"),
        New StrCountryCode("Poland", "PL", "POL"),
        New StrCountryCode("Portugal", "PT", "PRT"),
        New StrCountryCode("Puerto Rico", "PR", "PRI"),
        New StrCountryCode("Qatar", "QA", "QAT"),
        New StrCountryCode("Reunion Island", "RE", "REU"),
        New StrCountryCode("Romania", "RO", "ROU"),
        New StrCountryCode("Russia", "RU", "RUS"),
        New StrCountryCode("Rwanda", "RW", "RWA"),
        New StrCountryCode("Saint Kitts and Nevis", "KN", "KNA"),
        New StrCountryCode("Saint Lucia", "LC", "LCA"),
        New StrCountryCode("Saint Vincent and the Grenadines", "VC", "VCT"),
        New StrCountryCode("Samoa", "WS", "WSM"),
        New StrCountryCode("San Marino", "SM", "SMR"),
        New StrCountryCode("Sao Tome and Principe", "ST", "STP"),
        New StrCountryCode("Saudi Arabia", "SA", "SAU"),
        New StrCountryCode("Senegal", "SN", "SEN"),
        New StrCountryCode("Serbia", "RS", "SRB"),
        New StrCountryCode("Seychelles", "SC", "SYC"),
        New StrCountryCode("Sierra Leone", "SL", "SLE"),
        New StrCountryCode("Singapore", "SG", "SGP"),
        New StrCountryCode("Slovakia", "SK", "SVK"),
        New StrCountryCode("Slovenia", "SI", "SVN"),
        New StrCountryCode("Solomon Islands", "SB", "SLB"),
        New StrCountryCode("Somalia", "SO", "SOM"),
        New StrCountryCode("South Africa", "ZA", "ZAF"),
        New StrCountryCode("South Korea", "KR", "KOR"),
        New StrCountryCode("South Sudan", "SS", "SSD"),
        New StrCountryCode("Spain", "ES", "ESP"),
        New StrCountryCode("Sri Lanka", "LK", "LKA"),
        New StrCountryCode("Sudan", "SD", "SDN"),
        New StrCountryCode("Suriname", "SR", "SUR"),
        New StrCountryCode("Swaziland", "SZ", "SWZ"),
        New StrCountryCode("Sweden", "SE", "SWE"),
        New StrCountryCode("Switzerland", "CH", "CHE"),
        New StrCountryCode("Syria", "SY", "SYR"),
        New StrCountryCode("Taiwan", "TW", "TWN"),
        New StrCountryCode("Tajikistan", "TJ", "TJK"),
        New StrCountryCode("Tanzania", "TZ", "TZA"),
        New StrCountryCode("Thailand", "TH", "THA"),
        New StrCountryCode("Tibet", "TB", "TIB"),
        New StrCountryCode("Timor Leste", "TL", "TLS"),
        New StrCountryCode("Togo", "TG", "TGO"),
        New StrCountryCode("Tokelau", "TK", "TKL"),
        New StrCountryCode("Tonga", "TO", "TON"),
        New StrCountryCode("Trinidad and Tobago", "TT", "TTO"),
        New StrCountryCode("Tunisia", "TN", "TUN"),
        New StrCountryCode("Turkey", "TR", "TUR"),
        New StrCountryCode("Turkmenistan", "TM", "TKM"),
        New StrCountryCode("Turks and Caicos Islands", "TC", "TCA"),
        New StrCountryCode("Tuvalu", "TV", "TUV"),
        New StrCountryCode("Uganda", "UG", "UGA"),
        New StrCountryCode("Ukraine", "UA", "UKR"),
        New StrCountryCode("United Arab Emirates", "AE", "ARE"),
        New StrCountryCode("United Kingdom", "GB", "GBR"),
        New StrCountryCode("United States", "US", "USA"),
        New StrCountryCode("Uruguay", "UY", "URY"),
        New StrCountryCode("Uzbekistan", "UZ", "UZB"),
        New StrCountryCode("Vanuatu", "VU", "VUT"),
        New StrCountryCode("Vatican", "VA", "VAT"),
        New StrCountryCode("Venezuela", "VE", "VEN"),
        New StrCountryCode("Vietnam", "VN", "VNM"),
        New StrCountryCode("Virgin Islands British", "VG", "VGB"),
        New StrCountryCode("Virgin Islands USA", "VI", "VIR"),
        New StrCountryCode("Wallis and Futuna Islands", "WF", "WLF"),
        New StrCountryCode("Western Sahara", "EH", "ESH"),
        New StrCountryCode("Yemen", "YE", "YEM"),
        New StrCountryCode("Zambia", "ZM", "ZMB"),
        New StrCountryCode("Zimbabwe", "ZW", "ZWE")
    }

    Private _disposedValue As Boolean
    ''' <summary>
    ''' Filled once by the constructor and never rebuilt here. Because CountriesList returns this
    ''' same list, anything a caller adds or removes through it changes what GetNumCountries,
    ''' CountryName and GetCountry see.
    ''' </summary>
    Private _countries As New List(Of Country)
    Public Sub New()
        ' Creates one Country per table row in the same order, so index 0 is Afghanistan and the
        ' last index is Zimbabwe.
        For Each C As StrCountryCode In CountryCodes
            _countries.Add(New Country(C.name, C.code_d2, C.code_d3))
        Next
        _disposedValue = False
    End Sub


    ''' <summary>
    ''' Starts at one entry per table row and changes only through edits a caller makes via
    ''' CountriesList.
    ''' </summary>
    Public Function GetNumCountries() As Integer
        Return _countries.Count
    End Function

    ''' <summary>
    ''' Returns the live list, not a copy, so sorting or editing it changes the indexes that
    ''' CountryName uses.
    ''' </summary>
    Public ReadOnly Property CountriesList As List(Of Country)
        Get
            Return _countries
        End Get
    End Property

    Public Function CountryName(index As Integer) As String
        ' Both bounds are checked, so -1 or an index equal to Count returns Nothing instead of
        ' throwing. And evaluates both sides, and neither side touches the list.
        If index >= 0 And index < _countries.Count Then
            Return _countries(index).Name
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Lowercases the argument and each stored name and removes their spaces, then returns the
    ''' first exact match. "united states", "UnitedStates" and "UNITED STATES" all find United
    ''' States, but "Guinea-Bissau" misses Guinea Bissau because hyphens are kept.
    ''' </summary>
    Public Function GetCountry(country_name As String) As Country
        ' country_name must not be Nothing, because ToLower is called on it directly. ToLower uses
        ' the current culture, and the same normalisation is applied to every stored name.
        Dim country_name_lc As String = country_name.ToLower.Replace(" ", "")

        ' A linear scan in list order where the first match wins, so if a caller adds a second
        ' entry with the same normalised name, the earlier one is returned.
        For Each C As Country In _countries
            Dim c_name As String = C.Name.ToLower.Replace(" ", "")

            If country_name_lc = c_name Then
                Return C
            End If
        Next
        ' When no name matches, the method returns Nothing rather than throwing, so callers must
        ' check the result.
        Return Nothing

    End Function

End Class
