namespace SigningEnums
{
    /// <summary>
    /// List of country codes
    /// </summary>
    public enum CountryCode : int
    {
        /// <summary>
        /// AFGHANISTAN:
        /// </summary>
        AFG = 93,
        /// <summary>
        /// Albania
        /// </summary>
        ALB = 355,
        /// <summary>
        /// Algeria
        /// </summary>
        DZA = 213,
        /// <summary>
        /// American Samoa
        /// </summary>
        ASM = 1684,
        /// <summary>
        /// Andorra
        /// </summary>
        AND = 376,
        /// <summary>
        /// Angola
        /// </summary>
        AGO = 244,
        /// <summary>
        /// Anguilla
        /// </summary>
        AIA = 1264,
        /// <summary>
        /// Antarctica
        /// </summary>
        ATA = 672,
        /// <summary>
        /// Antigua and Barbuda
        /// </summary>
        ATG = 1268,
        /// <summary>
        /// Argentina
        /// </summary>
        ARG = 54,
        /// <summary>
        /// Armenia
        /// </summary>
        ARM = 374,
        /// <summary>
        /// Aruba
        /// </summary>
        ABW = 297,
        /// <summary>
        /// Australia
        /// </summary>
        AUS = 61,
        /// <summary>
        /// Austria
        /// </summary>
        AUT = 43,
        /// <summary>
        /// Azerbaijan
        /// </summary>
        AZE = 994,
        /// <summary>
        /// Bahamas
        /// </summary>
        BHS = 1242,
        /// <summary>
        /// Bahrain
        /// </summary>
        BHR = 973,
        /// <summary>
        /// Bangladesh
        /// </summary>
        BGD = 880,
        /// <summary>
        /// Barbados
        /// </summary>
        BRB = 1246,
        /// <summary>
        /// Belarus
        /// </summary>
        BLR = 375,
        /// <summary>
        /// Belgium
        /// </summary>
        BEL = 32,
        /// <summary>
        /// Belize
        /// </summary>
        BLZ = 501,
        /// <summary>
        /// Benin
        /// </summary>
        BEN = 229,
        /// <summary>
        /// Bermuda
        /// </summary>
        BMU = 1441,
        /// <summary>
        /// Bhutan
        /// </summary>
        BTN = 975,
        /// <summary>
        /// Bolivia
        /// </summary>
        BOL = 591,
        /// <summary>
        /// Bosnia and Herzegovina
        /// </summary>
        BIH = 387,
        /// <summary>
        /// Botswana
        /// </summary>
        BWA = 267,
        /// <summary>
        /// Brazil
        /// </summary>
        BRA = 55,
        /// <summary>
        /// British Indian Ocean Territory
        /// </summary>
        IOT = 246,
        /// <summary>
        /// Virgin Islands, British
        /// </summary>
        VGB = 1284,
        /// <summary>
        /// Brunei Darussalam
        /// </summary>
        BRN = 673,
        /// <summary>
        /// Bulgaria
        /// </summary>
        BGR = 359,
        /// <summary>
        /// Burkina Faso
        /// </summary>
        BFA = 226,
        /// <summary>
        /// Burundi
        /// </summary>
        BDI = 257,
        /// <summary>
        /// Cambodia
        /// </summary>
        KHM = 855,
        /// <summary>
        /// Cameroon
        /// </summary>
        CMR = 237,
        /// <summary>
        /// Canada
        /// </summary>
        CAN = 1,
        /// <summary>
        /// Cape Verde
        /// </summary>
        CPV = 238,
        /// <summary>
        /// Cayman Islands
        /// </summary>
        CYM = 1345,
        /// <summary>
        /// Central African Republic
        /// </summary>
        CAF = 236,
        /// <summary>
        /// Chad
        /// </summary>
        TCD = 235,
        /// <summary>
        /// Chile
        /// </summary>
        CHL = 56,
        /// <summary>
        /// China
        /// </summary>
        CHN = 86,
        /// <summary>
        /// Christmas Island
        /// </summary>
        CXR = 61,
        /// <summary>
        /// Cocos (Keeling) Islands
        /// </summary>
        CCK = 61,
        /// <summary>
        /// Colombia
        /// </summary>
        COL = 57,
        /// <summary>
        /// Comoros
        /// </summary>
        COM = 269,
        /// <summary>
        /// Cook Islands (the)
        /// </summary>
        COK = 682,
        /// <summary>
        /// Costa Rica
        /// </summary>
        CRI = 506,
        /// <summary>
        /// Croatia
        /// </summary>
        HRV = 385,
        /// <summary>
        /// Cuba
        /// </summary>
        CUB = 53,
        /// <summary>
        /// Curaçao
        /// </summary>
        CUW = 599,
        /// <summary>
        /// Cyprus
        /// </summary>
        CYP = 357,
        /// <summary>
        /// Czech Republic
        /// </summary>
        CZE = 420,
        /// <summary>
        /// Congo, the Democratic Republic of the
        /// </summary>
        COD = 243,
        /// <summary>
        /// Denmark
        /// </summary>
        DNK = 45,
        /// <summary>
        /// Djibouti
        /// </summary>
        DJI = 253,
        /// <summary>
        /// Dominica
        /// </summary>
        DMA = 1767,
        /// <summary>
        /// Timor-Leste
        /// </summary>
        TLS = 670,
        /// <summary>
        /// Ecuador
        /// </summary>
        ECU = 593,
        /// <summary>
        /// Egypt
        /// </summary>
        EGY = 20,
        /// <summary>
        /// El Salvador
        /// </summary>
        SLV = 503,
        /// <summary>
        /// Equatorial Guinea
        /// </summary>
        GNQ = 240,
        /// <summary>
        /// Eritrea
        /// </summary>
        ERI = 291,
        /// <summary>
        /// Estonia
        /// </summary>
        EST = 372,
        /// <summary>
        /// Ethiopia
        /// </summary>
        ETH = 251,
        /// <summary>
        /// Falkland Islands (the) [Malvinas]
        /// </summary>
        FLK = 500,
        /// <summary>
        /// Faroe Islands
        /// </summary>
        FRO = 298,
        /// <summary>
        /// Fiji
        /// </summary>
        FJI = 679,
        /// <summary>
        /// Finland
        /// </summary>
        FIN = 358,
        /// <summary>
        /// France
        /// </summary>
        FRA = 33,
        /// <summary>
        /// French Polynesia
        /// </summary>
        PYF = 689,
        /// <summary>
        /// Gabon
        /// </summary>
        GAB = 241,
        /// <summary>
        /// Gambia (the)
        /// </summary>
        GMB = 220,
        /// <summary>
        /// Georgia
        /// </summary>
        GEO = 995,
        /// <summary>
        /// Germany
        /// </summary>
        DEU = 49,
        /// <summary>
        /// Ghana
        /// </summary>
        GHA = 233,
        /// <summary>
        /// Gibraltar
        /// </summary>
        GIB = 350,
        /// <summary>
        /// Greece
        /// </summary>
        GRC = 30,
        /// <summary>
        /// Greenland
        /// </summary>
        GRL = 299,
        /// <summary>
        /// Grenada
        /// </summary>
        GRD = 1473,
        /// <summary>
        /// Guam
        /// </summary>
        GUM = 1671,
        /// <summary>
        /// Guatemala
        /// </summary>
        GTM = 502,
        /// <summary>
        /// Guinea
        /// </summary>
        GIN = 224,
        /// <summary>
        /// Guinea-Bissau
        /// </summary>
        GNB = 245,
        /// <summary>
        /// Guyana
        /// </summary>
        GUY = 592,
        /// <summary>
        /// Haiti
        /// </summary>
        HTI = 509,
        /// <summary>
        /// Honduras
        /// </summary>
        HND = 504,
        /// <summary>
        /// Hong Kong
        /// </summary>
        HKG = 852,
        /// <summary>
        /// Hungary
        /// </summary>
        HUN = 36,
        /// <summary>
        /// Iceland
        /// </summary>
        ISL = 354,
        /// <summary>
        /// India
        /// </summary>
        IND = 91,
        /// <summary>
        /// Indonesia
        /// </summary>
        IDN = 62,
        /// <summary>
        /// Iran
        /// </summary>
        IRN = 98,
        /// <summary>
        /// Iraq
        /// </summary>
        IRQ = 964,
        /// <summary>
        /// Ireland
        /// </summary>
        IRL = 353,
        /// <summary>
        /// Israel
        /// </summary>
        ISR = 972,
        /// <summary>
        /// Italy
        /// </summary>
        ITA = 39,
        /// <summary>
        /// Côte d'Ivoire
        /// </summary>
        CIV = 225,
        /// <summary>
        /// Jamaica
        /// </summary>
        JAM = 1876,
        /// <summary>
        /// Japan
        /// </summary>
        JPN = 81,
        /// <summary>
        /// Jordan
        /// </summary>
        JOR = 962,
        /// <summary>
        /// Kazakhstan
        /// </summary>
        KAZ = 7,
        /// <summary>
        /// Kenya
        /// </summary>
        KEN = 254,
        /// <summary>
        /// Kiribati
        /// </summary>
        KIR = 686,
        /// <summary>
        /// Kosovo
        /// </summary>
        XKX = 383,
        /// <summary>
        /// Kuwait
        /// </summary>
        KWT = 965,
        /// <summary>
        /// Kyrgyzstan
        /// </summary>
        KGZ = 996,
        /// <summary>
        /// Lao People's Democratic Republic
        /// </summary>
        LAO = 856,
        /// <summary>
        /// Latvia
        /// </summary>
        LVA = 371,
        /// <summary>
        /// Lebanon
        /// </summary>
        LBN = 961,
        /// <summary>
        /// Lesotho
        /// </summary>
        LSO = 266,
        /// <summary>
        /// Liberia
        /// </summary>
        LBR = 231,
        /// <summary>
        /// Libya
        /// </summary>
        LBY = 218,
        /// <summary>
        /// Liechtenstein
        /// </summary>
        LIE = 423,
        /// <summary>
        /// Lithuania
        /// </summary>
        LTU = 370,
        /// <summary>
        /// Luxembourg
        /// </summary>
        LUX = 352,
        /// <summary>
        /// Macao
        /// </summary>
        MAC = 853,
        /// <summary>
        /// Macedonia, the former Yugoslav Republic of
        /// </summary>
        MKD = 389,
        /// <summary>
        /// Madagascar
        /// </summary>
        MDG = 261,
        /// <summary>
        /// Malawi
        /// </summary>
        MWI = 265,
        /// <summary>
        /// Malaysia
        /// </summary>
        MYS = 60,
        /// <summary>
        /// Maldives
        /// </summary>
        MDV = 960,
        /// <summary>
        /// Mali
        /// </summary>
        MLI = 223,
        /// <summary>
        /// Malta
        /// </summary>
        MLT = 356,
        /// <summary>
        /// Marshall Islands (the)
        /// </summary>
        MHL = 692,
        /// <summary>
        /// Mauritania
        /// </summary>
        MRT = 222,
        /// <summary>
        /// Mauritius
        /// </summary>
        MUS = 230,
        /// <summary>
        /// Mayotte
        /// </summary>
        MYT = 262,
        /// <summary>
        /// Mexico
        /// </summary>
        MEX = 52,
        /// <summary>
        /// Micronesia, Federated States of
        /// </summary>
        FSM = 691,
        /// <summary>
        /// Moldova, Republic of
        /// </summary>
        MDA = 373,
        /// <summary>
        /// Monaco
        /// </summary>
        MCO = 377,
        /// <summary>
        /// Mongolia
        /// </summary>
        MNG = 976,
        /// <summary>
        /// Montenegro
        /// </summary>
        MNE = 382,
        /// <summary>
        /// Montserrat
        /// </summary>
        MSR = 1664,
        /// <summary>
        /// Morocco
        /// </summary>
        MAR = 212,
        /// <summary>
        /// Mozambique
        /// </summary>
        MOZ = 258,
        /// <summary>
        /// Myanmar
        /// </summary>
        MMR = 95,
        /// <summary>
        /// Namibia
        /// </summary>
        NAM = 264,
        /// <summary>
        /// Nauru
        /// </summary>
        NRU = 674,
        /// <summary>
        /// Nepal
        /// </summary>
        NPL = 977,
        /// <summary>
        /// Netherlands (the)
        /// </summary>
        NLD = 31,
        /// <summary>
        /// Netherlands Antilles
        /// </summary>
        ANT = 599,
        /// <summary>
        /// New Caledonia
        /// </summary>
        NCL = 687,
        /// <summary>
        /// New Zealand
        /// </summary>
        NZL = 64,
        /// <summary>
        /// Nicaragua
        /// </summary>
        NIC = 505,
        /// <summary>
        /// Niger
        /// </summary>
        NER = 227,
        /// <summary>
        /// Nigeria
        /// </summary>
        NGA = 234,
        /// <summary>
        /// Niue
        /// </summary>
        NIU = 683,
        /// <summary>
        /// Korea, Democratic People's Republic of
        /// </summary>
        PRK = 850,
        /// <summary>
        /// Northern Mariana Islands
        /// </summary>
        MNP = 1670,
        /// <summary>
        /// Norway
        /// </summary>
        NOR = 47,
        /// <summary>
        /// Oman
        /// </summary>
        OMN = 968,
        /// <summary>
        /// Pakistan
        /// </summary>
        PAK = 92,
        /// <summary>
        /// Palau
        /// </summary>
        PLW = 680,
        /// <summary>
        /// Palestinian Territory, Occupied
        /// </summary>
        PSE = 970,
        /// <summary>
        /// Panama
        /// </summary>
        PAN = 507,
        /// <summary>
        /// Papua New Guinea
        /// </summary>
        PNG = 675,
        /// <summary>
        /// Paraguay
        /// </summary>
        PRY = 595,
        /// <summary>
        /// Peru
        /// </summary>
        PER = 51,
        /// <summary>
        /// Philippines
        /// </summary>
        PHL = 63,
        /// <summary>
        /// Pitcairn
        /// </summary>
        PCN = 64,
        /// <summary>
        /// Poland
        /// </summary>
        POL = 48,
        /// <summary>
        /// Portugal
        /// </summary>
        PRT = 351,
        /// <summary>
        /// Qatar
        /// </summary>
        QAT = 974,
        /// <summary>
        /// Congo
        /// </summary>
        COG = 242,
        /// <summary>
        /// Réunion
        /// </summary>
        REU = 262,
        /// <summary>
        /// Romania
        /// </summary>
        ROU = 40,
        /// <summary>
        /// Russian Federation (the)
        /// </summary>
        RUS = 7,
        /// <summary>
        /// Rwanda
        /// </summary>
        RWA = 250,
        /// <summary>
        /// Saint Barthélemy
        /// </summary>
        BLM = 590,
        /// <summary>
        /// Saint Helena, Ascension and Tristan da Cunha
        /// </summary>
        SHN = 290,
        /// <summary>
        /// Saint Martin (French part)
        /// </summary>
        MAF = 590,
        /// <summary>
        /// Saint Pierre and Miquelon
        /// </summary>
        SPM = 508,
        /// <summary>
        /// Samoa
        /// </summary>
        WSM = 685,
        /// <summary>
        /// San Marino
        /// </summary>
        SMR = 378,
        /// <summary>
        /// Sao Tome and Principe
        /// </summary>
        STP = 239,
        /// <summary>
        /// Saudi Arabia
        /// </summary>
        SAU = 966,
        /// <summary>
        /// Senegal
        /// </summary>
        SEN = 221,
        /// <summary>
        /// Serbia
        /// </summary>
        SRB = 381,
        /// <summary>
        /// Seychelles
        /// </summary>
        SYC = 248,
        /// <summary>
        /// Sierra Leone
        /// </summary>
        SLE = 232,
        /// <summary>
        /// Singapore
        /// </summary>
        SGP = 65,
        /// <summary>
        /// Sint Maarten (Dutch part)
        /// </summary>
        SXM = 1721,
        /// <summary>
        /// Slovakia
        /// </summary>
        SVK = 421,
        /// <summary>
        /// Slovenia
        /// </summary>
        SVN = 386,
        /// <summary>
        /// Solomon Islands (the)
        /// </summary>
        SLB = 677,
        /// <summary>
        /// Somalia
        /// </summary>
        SOM = 252,
        /// <summary>
        /// South Africa
        /// </summary>
        ZAF = 27,
        /// <summary>
        /// Korea, Republic of (South)
        /// </summary>
        KOR = 82,
        /// <summary>
        /// South Sudan
        /// </summary>
        SSD = 211,
        /// <summary>
        /// Spain
        /// </summary>
        ESP = 34,
        /// <summary>
        /// Sri Lanka
        /// </summary>
        LKA = 94,
        /// <summary>
        /// Sudan (the)
        /// </summary>
        SDN = 249,
        /// <summary>
        /// Suriname
        /// </summary>
        SUR = 597,
        /// <summary>
        /// Svalbard and Jan Mayen
        /// </summary>
        SJM = 47,
        /// <summary>
        /// Swaziland
        /// </summary>
        SWZ = 268,
        /// <summary>
        /// Sweden
        /// </summary>
        SWE = 46,
        /// <summary>
        /// Switzerland
        /// </summary>
        CHE = 41,
        /// <summary>
        /// Syrian Arab Republic
        /// </summary>
        SYR = 963,
        /// <summary>
        /// Taiwan
        /// </summary>
        TWN = 886,
        /// <summary>
        /// Tajikistan
        /// </summary>
        TJK = 992,
        /// <summary>
        /// Tanzania, United Republic of
        /// </summary>
        TZA = 255,
        /// <summary>
        /// Thailand
        /// </summary>
        THA = 66,
        /// <summary>
        /// Togo
        /// </summary>
        TGO = 228,
        /// <summary>
        /// Tokelau
        /// </summary>
        TKL = 690,
        /// <summary>
        /// Tonga
        /// </summary>
        TON = 676,
        /// <summary>
        /// Trinidad and Tobago
        /// </summary>
        TTO = 1868,
        /// <summary>
        /// Tunisia
        /// </summary>
        TUN = 216,
        /// <summary>
        /// Turkey
        /// </summary>
        TUR = 90,
        /// <summary>
        /// Turkmenistan
        /// </summary>
        TKM = 993,
        /// <summary>
        /// Tuvalu
        /// </summary>
        TUV = 688,
        /// <summary>
        /// Uganda
        /// </summary>
        UGA = 256,
        /// <summary>
        /// Ukraine
        /// </summary>
        UKR = 380,
        /// <summary>
        /// United Arab Emirates (the)
        /// </summary>
        ARE = 971,
        /// <summary>
        /// United Kingdom (the)
        /// </summary>
        GBR = 44,
        /// <summary>
        /// United States (the)
        /// </summary>
        USA = 1,
        /// <summary>
        /// Uruguay
        /// </summary>
        URY = 598,
        /// <summary>
        /// Uzbekistan
        /// </summary>
        UZB = 998,
        /// <summary>
        /// Vanuatu
        /// </summary>
        VUT = 678,
        /// <summary>
        /// Holy See (Vatican City State)
        /// </summary>
        VAT = 379,
        /// <summary>
        /// Venezuela, Bolivarian Republic of
        /// </summary>
        VEN = 58,
        /// <summary>
        /// Viet Nam
        /// </summary>
        VNM = 84,
        /// <summary>
        /// Wallis and Futuna
        /// </summary>
        WLF = 681,
        /// <summary>
        /// Western Sahara
        /// </summary>
        ESH = 212,
        /// <summary>
        /// Yemen
        /// </summary>
        YEM = 967,
        /// <summary>
        /// Zambia
        /// </summary>
        ZMB = 260,
        /// <summary>
        /// Zimbabwe
        /// </summary>
        ZWE = 263
    }
}
