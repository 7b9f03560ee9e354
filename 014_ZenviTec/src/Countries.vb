' Builds an in-memory catalogue of countries from a fixed table of names with their two- and
' three-letter codes, and lets callers look entries up by position or by name. The Countries
' constructor walks the CountryCodes table in order and wraps each row in a new Country object
' appended to a private list. Every later query scans that same list, so an index matches the
' row's position in the table. Country objects order and compare themselves by name only; their
' codes take no part. Option Compare Text affects only the VB string operators such as the = used
' in GetCountry, not String.Equals or String.CompareTo.
Option Compare Text

''' <summary>
''' Name is the identity of a Country: ordering and IEquatable equality read only _name, so two
''' objects with different codes but the same name are equal.
''' </summary>
Public Class Country
    Implements ICloneable
    Implements IComparable
    Implements IEquatable(Of Country)

    ' Country name
    Private _name As String
    ' Country 2 letters code
    Private _code_2d As String
    ' Country 3 letters code
    Private _code_3d As String

    ''' <summary>
    ''' <para>Default constructor.</para>
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' <para>Creates instance of country object.</para>
    ''' </summary>
    ''' <param name="country_name">Name of the country.</param>
    ''' <param name="code_2d">Country ISO 3166-1 alpha-2 code.</param>
    ''' <param name="code_3d">Country ISO 3166-1 alpha-3 code.</param>
    Public Sub New(country_name As String, code_2d As String, code_3d As String)
        ' Values are stored exactly as passed, with no length, case or null check; the
        ' parameterless constructor instead leaves all three fields Nothing, and CompareTo or
        ' Equals on such an instance throws NullReferenceException when it dereferences _name.
        Me._name = country_name
        Me._code_2d = code_2d
        Me._code_3d = code_3d
    End Sub

    ''' <summary>
    ''' <para>Creates a copy of this instance of the country object.</para>
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        ' The clone is a new object holding the same three strings, so later setting a property on
        ' either object does not change the other.
        Return New Country(Me._name, Me._code_2d, Me._code_3d)
    End Function

    ''' <summary>
    ''' <para>Compares current instance of country object against provided object.</para>
    ''' </summary>
    ''' <param name="obj">Object to compare against.</param>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        ' Throws InvalidCastException when obj is not a Country, and NullReferenceException when
        ' obj is Nothing, because CType then yields Nothing and its _name is read.
        ' String.CompareTo uses the current culture rather than Option Compare Text; for example
        ' "Chad" against "Chile" is negative because "a" sorts before "i".
        Return Me._name.CompareTo(CType(obj, Country)._name)
    End Function

    ''' <summary>
    ''' <para>Compares current instance of country object against provided same type object.</para>
    ''' </summary>
    ''' <param name="other">Object to compare against.</param>
    ''' <returns>True if equal, false otherwise.</returns>
    Public Overloads Function Equals(other As Country) As Boolean Implements IEquatable(Of Country).Equals
        ' String.Equals here is ordinal and case-sensitive, so "france" does not equal "France"
        ' even under Option Compare Text. Because codes are ignored, the "Great Britain" and
        ' "United Kingdom" rows, which share GB and GBR, are not equal. A Nothing argument throws
        ' NullReferenceException.
        Return Me._name.Equals(other._name)
    End Function

    ''' <summary>
    ''' <para>Gets/sets the country name.</para>
    ''' </summary>
    ''' <returns>Country name.</returns>
    Public Property Name As String
        Get
            Return Me._name
        End Get
        Set(value As String)
            ' Renaming a Country that sits in a Countries list changes what GetCountry finds and
            ' what CountryName returns, because the list holds this same object.
            Me._name = value
        End Set
    End Property

    ''' <summary>
    ''' <para>Gets/sets 2 letters ISO 3166-1 alpha-2 code.</para>
    ''' </summary>
    ''' <returns>Country code.</returns>
    Public Property CodeDigits2 As String
        Get
            Return Me._code_2d
        End Get
        Set(value As String)
            ' Any string is accepted, including one that is not two letters long or is lower case.
            Me._code_2d = value
        End Set
    End Property

    ''' <summary>
    ''' <para>Gets/sets 3 letters ISO 3166-1 alpha-3 code.</para>
    ''' </summary>
    ''' <returns>Country code.</returns>
    Public Property CodeDigits3 As String
        Get
            Return Me._code_3d
        End Get
        Set(value As String)
            ' As with the two-letter code, the value is stored unchecked and has no effect on
            ' equality or ordering.
            Me._code_3d = value
        End Set
    End Property
End Class

''' <summary>
''' <para>Contains definition of the countries as defined by ISO 3166-1.</para>
''' </summary>
Public Class Countries

    ''' <summary>
    ''' Structure containing unified description of the license plate supporting country.
    ''' </summary>
    Public Structure StrCountryCode
        ''' <summary>
        ''' Country name.
        ''' </summary>
        Public name As String

        ''' <summary>
        ''' Country alpha-2 code (two letters, capital English letters) based on ISO 3166-1 country code system.
        ''' </summary>
        Public code_d2 As String

        ''' <summary>
        ''' Country alpha-3 code (three letters, capital English letters) based on ISO 3166-1 country code system.
        ''' </summary>
        Public code_d3 As String

        ''' <summary>
        ''' Creates instance of StrCountryCode object.
        ''' </summary>
        ''' <param name="country_name">Country name.</param>
        ''' <param name="country_code_d2">2-Letter country code.</param>
        ''' <param name="country_code_d3">3-Letter country code.</param>
        Public Sub New(country_name As String, country_code_d2 As String, country_code_d3 As String)
            ' StrCountryCode is a value type, so each row copied out of the table (as in the For
            ' Each in the Countries constructor) is an independent copy of these three fields.
            name = country_name
            code_d2 = country_code_d2
            code_d3 = country_code_d3
        End Sub
    End Structure

    ''' <summary>
    ''' Rows are listed by name, and their order fixes the zero-based index that CountryName uses.
    ''' Codes are not unique keys here: "Holy See" and "Vatican" both carry VA and VAT, "East Timor"
    ''' and "Timor Leste" both carry TL and TLS, and "Great Britain" and "United Kingdom" both carry
    ''' GB and GBR. Names are the only field that differs between rows, which is what GetCountry
    ''' relies on.
    ''' </summary>
    Private CountryCodes() As StrCountryCode = New StrCountryCode() _
        {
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
    ''' The field initializer runs before the constructor body, so the list already exists when New
    ''' starts adding entries to it.
    ''' </summary>
    Private _countries As List(Of Country) = New List(Of Country)

    Public Sub New()
        ' Each Countries instance builds its own fresh Country objects, so two Countries instances
        ' never share entries. Appending in table order keeps element i equal to row i of
        ' CountryCodes until a caller edits the list.
        For Each entry As StrCountryCode In CountryCodes
            _countries.Add(New Country(entry.name, entry.code_d2, entry.code_d3))
        Next
        ' The flag is only set here. Nothing else in this class reads or changes it.
        Me._disposedValue = False
    End Sub

    ''' <summary>
    ''' <para>Gets number of countries in this collection.</para>
    ''' </summary>
    ''' <returns>Number of countries in this collection.</returns>
    Public Function GetNumCountries() As Integer
        ' Equals the table length only as long as no caller has added or removed items through
        ' CountriesList.
        Return _countries.Count
    End Function

    ''' <summary>
    ''' <para>Gets countries list.</para>
    ''' </summary>
    ''' <returns>List of countries.</returns>
    Public ReadOnly Property CountriesList As List(Of Country)
        Get
            ' Returns the class's own list rather than a copy. Adding, removing, reordering or
            ' renaming through it changes what GetNumCountries, CountryName and GetCountry report
            ' for this instance.
            Return Me._countries
        End Get
    End Property

    ''' <summary>
    ''' <para>Gets country name.</para>
    ''' </summary>
    ''' <param name="index">Zero based index of the country.</param>
    ''' <returns>Country name if index is valid, or null otherwise.</returns>
    Public Function CountryName(index As Integer) As String
        ' Both bounds are checked, so negative and too-large indexes fall through to Nothing
        ' instead of raising ArgumentOutOfRangeException. With the unmodified table, index 0 gives
        ' "Afghanistan", and index GetNumCountries() gives Nothing.
        If index >= 0 And index < Me._countries.Count Then
            Return Me._countries.Item(index).Name
        End If

        ' Callers must test for Nothing, since an out-of-range index is reported this way rather
        ' than by an exception.
        Return Nothing
    End Function

    ''' <summary>
    ''' <para>Gets existing country object.</para>
    ''' </summary>
    ''' <param name="country_name">Name of the country.</param>
    ''' <returns>Country object if it exists in the container, or null otherwise.</returns>
    Public Function GetCountry(country_name As String) As Country
        ' The search key is normalized by lowering case and removing plain space characters only,
        ' so "united kingdom" and "UnitedKingdom" both match "United Kingdom", while tabs or
        ' hyphens are kept and stop a match. A Nothing argument throws NullReferenceException at
        ' ToLower.
        Dim name As String = country_name.ToLower.Replace(" ", "")

        ' A linear scan over the current list, normalizing each stored name on every call, so cost
        ' grows with the list length.
        For Each cnt In Me._countries
            Dim cnt_name As String = cnt.Name.ToLower.Replace(" ", "")

            ' Under Option Compare Text this = compares as text and ignores case, although both
            ' sides are already lower case. The first match in list order wins, so if two names
            ' normalize alike, for example "New Zealand" and a renamed "NewZealand", the earlier
            ' one is returned.
            If name = cnt_name Then
                Return cnt
            End If
        Next

        ' Only names are searched, so a code such as "GB" or "USA" finds nothing and returns
        ' Nothing.
        Return Nothing
    End Function

End Class
