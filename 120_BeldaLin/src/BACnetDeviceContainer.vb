' Holds what the program records about one device found on the network, and turns the device's
' numeric vendor code into readable text. The Imports line lets the field declarations use the
' library's address, segmentation and object-type types by their short names. Scanning code
' outside this class writes the public fields directly. The class runs no logic of its own on them
' except getVendorName, which reads VendorID each time it is called. That method walks one Select
' Case and returns either a fixed string for codes 0 through 1289 or the code's own decimal
' digits. No member connects the descriptive fields to the network fields, so keeping a container
' consistent is left to whoever fills it.
Imports System.IO.BACnet

''' <summary>
''' Per-device record for one device found on the network. Every member is a public field with no
''' checks, so any caller can change any value at any time. Reference-type fields other than
''' DeviceDT start as Nothing and must be assigned before use.
''' </summary>
Public Class BACnetDeviceContainer
    ''' <summary>
    ''' Nothing here limits the range. A UInteger takes any value from 0 to 4294967295, and zero is
    ''' also the value of a container that has never been filled in.
    ''' </summary>
    Public DeviceID As UInteger
    ''' <summary>
    ''' DeviceName is stored on its own: getVendorName never reads it, and nothing here derives it
    ''' from DeviceID or VendorID. A container can therefore carry a name that does not match its
    ''' other fields, and only the code that writes the fields keeps them in step.
    ''' </summary>
    Public DeviceName As String
    ''' <summary>
    ''' This is the only input to getVendorName. Because it defaults to 0, a container whose
    ''' VendorID was never set still gets a name from that lookup rather than a number.
    ''' </summary>
    Public VendorID As UInteger
    ''' <summary>
    ''' No unit or range is enforced here. The field stays 0 until assigned.
    ''' </summary>
    Public max_apdu As UInteger
    ''' <summary>
    ''' Until assigned, this holds the enum member whose numeric value is 0, the same as any
    ''' unassigned enum field.
    ''' </summary>
    Public segmentation As BacnetSegmentations
    ''' <summary>
    ''' This is a reference to a library address object and stays Nothing until set. Code that reads
    ''' it before assignment gets a NullReferenceException.
    ''' </summary>
    Public Adresse As BacnetAddress
    ''' <summary>
    ''' This starts as False for every new container. Nothing in this class sets or clears it, so
    ''' whoever runs a scan must reset it between scans.
    ''' </summary>
    Public alreadyInCurrentScan As Boolean
    ''' <summary>
    ''' The explicit False is the same as the Boolean default, so removing the initializer would not
    ''' change behaviour.
    ''' </summary>
    Public Structured As Boolean = False
    ''' <summary>
    ''' A fresh, empty DataTable is created for each container, so this field is never Nothing right
    ''' after construction. It has no columns until something adds them.
    ''' </summary>
    Public DeviceDT As New DataTable
    ''' <summary>
    ''' This is kept as text, and nothing here parses or checks it. Any format comparisons or
    ''' sorting depend on whatever wrote the string.
    ''' </summary>
    Public Timestamp As String
    ''' <summary>
    ''' Projekt, Author and Timestamp are free text with no link to the network fields. Changing one
    ''' of them does not touch DeviceID, VendorID or Adresse, and no member of this class reads
    ''' them. Any meaning they have comes from the code that writes them.
    ''' </summary>
    Public Projekt As String
    ''' <summary>
    ''' Author has no initializer. In VB the &amp; operator turns Nothing into zero-length text, so
    ''' a concatenation that uses Author works before it is assigned. Calling a member such as
    ''' Author.Length or Author.Trim before assignment throws a NullReferenceException instead.
    ''' </summary>
    Public Author As String
    ''' <summary>
    ''' This has no initializer, so it is Nothing until a dictionary is assigned. Adding or reading
    ''' before then throws. The Int16 key only covers -32768 to 32767, so a key outside that range
    ''' cannot be stored without overflow.
    ''' </summary>
    Public ObjectCount As Dictionary(Of Int16, Int32)
    ''' <summary>
    ''' This has no initializer and is Nothing until assigned. Each key maps to a list, so code that
    ''' adds entries must create the list for a new key before appending to it.
    ''' </summary>
    Public ObjectDict As Dictionary(Of BacnetObjectTypes, List(Of BACObject))
    ''' <summary>
    ''' The explicit False is the same as the Boolean default. Nothing in this class reads or writes
    ''' the flag.
    ''' </summary>
    Public BACnetContainerUpdate As Boolean = False


    ''' <summary>
    ''' Maps the numeric vendor code in VendorID to a display name. Listed codes run without gaps
    ''' from 0 to 1289, and any other value returns the number itself as text. For example, VendorID
    ''' 1290 returns "1290". A listed code never returns its own digits, so comparing the result
    ''' with VendorID.ToString() tells a listed code from an unlisted one. The mapping is not
    ''' one-to-one: several codes share the same returned string, so a name cannot be turned back
    ''' into a unique code.
    ''' </summary>
    Public Function getVendorName() As String
        ' VendorID is read at call time and the result is not cached. If the field changes between
        ' calls, the next call follows the new value. Cases are tested in order and the first
        ' match wins, so a Case value added twice would never reach its second branch.
        Select Case Me.VendorID
            ' Code 0 is also the default value of VendorID. An unset container therefore reports
            ' this name instead of falling through to the numeric text.
            Case 0
                ' A freshly constructed container lands here, so getVendorName() returns this name
                ' rather than the digit text. The test getVendorName() <> VendorID.ToString()
                ' therefore counts an unset container as a listed vendor. The result cannot tell a
                ' device that really reported code 0 from a container nobody filled in.
                Return "ASHRAE"
            Case 1
                Return "NIST"
            Case 2
                Return "The Trane Company"
            Case 3
                Return "McQuay International"
            Case 4
                Return "PolarSoft"
            Case 5
                ' This is the first result that contains a comma, and many later results contain
                ' one or more. Any comma-separated export of getVendorName must quote the field.
                ' Otherwise a name ending in a comma and a legal suffix is split into two columns,
                ' and every later column in that row shifts by one.
                Return "Johnson Controls, Inc."
            Case 6
                Return "American Auto-Matrix"
            Case 7
                ' Code 9's whole result (two entries below) is the start of this string, followed
                ' by a space and a parenthesized note, and code 22 follows the same pattern. A
                ' StartsWith or Contains test on code 9's text therefore matches codes 7, 9 and
                ' 22, and an exact equality test matches only 9.
                Return "Siemens Schweiz AG (Formerly: Landis & Staefa Division Europe)"
            Case 8
                ' This result is the exact start of the strings returned for codes 402 and 891. A
                ' StartsWith test on it therefore matches three codes. A StartsWith test on only
                ' its first word also reaches code 435, whose second word differs.
                Return "Delta Controls"
            Case 9
                Return "Siemens Schweiz AG"
            ' Code 10 returns exactly the same string as code 335. Anything that groups or counts
            ' devices by the returned name will merge these two codes.
            Case 10
                Return "Schneider Electric"
            Case 11
                ' This three-letter result is the start of code 19's result, which adds a space
                ' and two letters. An exact match keeps the two codes apart. A StartsWith or
                ' Contains test on this text matches both of them.
                Return "TAC"
            Case 12
                Return "Orion Analysis Corporation"
            Case 13
                Return "Teletrol Systems Inc."
            Case 14
                Return "Cimetrics Technology"
            Case 15
                Return "Cornell University"
            Case 16
                ' The last word of this result also appears in the strings for codes 129 and 1211.
                ' A Contains search on that one word returns three codes with different first
                ' words, so it cannot stand in for a lookup by code.
                Return "United Technologies Carrier"
            Case 17
                Return "Honeywell Inc."
            Case 18
                ' This result shares its last word with codes 17, 312 and 333. Code 333 joins its
                ' two words with a bare slash, while this one puts spaces around the slash. A
                ' search that splits on " / " therefore separates the words here but leaves code
                ' 333's text as one token.
                Return "Alerton / Honeywell"
            Case 19
                Return "TAC AB"
            Case 20
                Return "Hewlett-Packard Company"
            ' Code 21's name contains a typographic apostrophe, not an ASCII quote. Several later
            ' names also contain accented letters. The source file must be saved in an encoding
            ' that keeps these characters, or the returned text changes.
            Case 21
                Return "Dorsette’s Inc."
            Case 22
                Return "Siemens Schweiz AG (Formerly: Cerberus AG)"
            Case 23
                Return "York Controls Group"
            Case 24
                Return "Automated Logic Corporation"
            Case 25
                Return "CSI Control Systems International"
            Case 26
                ' The first twelve characters of this result, up to and including the four letters
                ' after the space, are the same as the start of code 226's result. StartsWith on
                ' that twelve-character prefix matches both codes, and the two strings only
                ' diverge at the thirteenth character.
                Return "Phoenix Controls Corporation"
            Case 27
                Return "Innovex Technologies, Inc."
            Case 28
                Return "KMC Controls, Inc."
            Case 29
                Return "Xn Technologies, Inc."
            Case 30
                Return "Hyundai Information Technology Co., Ltd."
            Case 31
                Return "Tokimec Inc."
            Case 32
                Return "Simplex"
            Case 33
                Return "North Building Technologies Limited"
            Case 34
                Return "Notifier"
            Case 35
                Return "Reliable Controls Corporation"
            Case 36
                Return "Tridium Inc."
            Case 37
                Return "Sierra Monitor Corporation"
            Case 38
                Return "Silicon Energy"
            Case 39
                ' Ampersands appear in this result and in many later ones. Building text with the
                ' VB & operator is unaffected, because the character is only data inside the
                ' string. Output formats that give & a meaning of their own, such as XML or HTML,
                ' must escape it before writing these names.
                Return "Kieback & Peter GmbH & Co KG"
            Case 40
                Return "Anacon Systems, Inc."
            Case 41
                Return "Systems Controls & Instruments, LLC"
            Case 42
                Return "Acuity Brands Lighting, Inc."
            Case 43
                Return "Micropower Manufacturing"
            Case 44
                Return "Matrix Controls"
            Case 45
                ' This name is written entirely in capitals, as are several others. VB compares
                ' strings with Option Compare Binary unless a file or project sets Option Compare
                ' Text, so matching typed text against these results with = is case-sensitive. A
                ' mixed-case spelling of the same word does not match unless an ignore-case
                ' comparison is used.
                Return "METALAIRE"
            Case 46
                Return "ESS Engineering"
            Case 47
                Return "Sphere Systems Pty Ltd."
            Case 48
                Return "Walker Technologies Corporation"
            Case 49
                Return "H I Solutions, Inc."
            Case 50
                Return "MBS GmbH"
            Case 51
                Return "SAMSON AG"
            Case 52
                Return "Badger Meter Inc."
            Case 53
                Return "DAIKIN Industries Ltd."
            Case 54
                Return "NARA Controls Inc."
            Case 55
                Return "Mammoth Inc."
            Case 56
                Return "Liebert Corporation"
            Case 57
                Return "SEMCO Incorporated"
            ' Code 58 returns the same string as code 478, so grouping by name merges these codes
            ' too.
            Case 58
                Return "Air Monitor Corporation"
            Case 59
                Return "TRIATEK, LLC"
            Case 60
                Return "NexLight"
            Case 61
                Return "Multistack"
            Case 62
                Return "TSI Incorporated"
            Case 63
                Return "Weather-Rite, Inc."
            Case 64
                Return "Dunham-Bush"
            Case 65
                Return "Reliance Electric"
            Case 66
                Return "LCS Inc."
            Case 67
                Return "Regulator Australia PTY Ltd."
            Case 68
                Return "Touch-Plate Lighting Controls"
            Case 69
                Return "Amann GmbH"
            Case 70
                Return "RLE Technologies"
            Case 71
                Return "Cardkey Systems"
            Case 72
                Return "SECOM Co., Ltd."
            Case 73
                ' This is the first result with a non-ASCII letter, an a with umlaut. Under the
                ' default binary comparison, a search that spells the same word with two ASCII
                ' letters in place of the umlaut finds nothing. A search must use the exact
                ' character to match this name and the others like it.
                Return "ABB Gebäudetechnik AG Bereich NetServ"
            Case 74
                Return "KNX Association cvba"
            Case 75
                Return "Institute of Electrical Installation Engineers of Japan (IEIEJ)"
            Case 76
                Return "Nohmi Bosai, Ltd."
            Case 77
                Return "Carel S.p.A."
            Case 78
                ' Code 526's result is the start of this string, and this one continues with a
                ' comma, a country word containing n with tilde, and a legal suffix. StartsWith on
                ' code 526's text matches both codes, and an exact comparison matches only one of
                ' them.
                Return "UTC Fire & Security España, S.L."
            Case 79
                Return "Hochiki Corporation"
            Case 80
                Return "Fr. Sauter AG"
            Case 81
                Return "Matsushita Electric Works, Ltd."
            Case 82
                ' Seven codes (82, 83, 92, 99, 173, 434 and 781) return names that begin with this
                ' result's first word. Six of them, all but 83, also share the second word.
                ' Filtering the results by that prefix therefore returns a group of codes rather
                ' than a single vendor.
                Return "Mitsubishi Electric Corporation, Inazawa Works"
            Case 83
                Return "Mitsubishi Heavy Industries, Ltd."
            Case 84
                Return "Xylem, Inc."
            Case 85
                Return "Yamatake Building Systems Co., Ltd."
            Case 86
                Return "The Watt Stopper, Inc."
            Case 87
                Return "Aichi Tokei Denki Co., Ltd."
            Case 88
                Return "Activation Technologies, LLC"
            Case 89
                Return "Saia-Burgess Controls, Ltd."
            Case 90
                ' This result differs from code 450's only by the comma after the first word. An
                ' exact comparison keeps them apart, and a comparison that strips punctuation
                ' merges them. StartsWith on the first word alone matches these two and also codes
                ' 302, 549 and 1141.
                Return "Hitachi, Ltd."
            Case 91
                Return "Bramelin Corp./Trend Control Systems Ltd."
            Case 92
                Return "Mitsubishi Electric Lighting Corporation"
            Case 93
                Return "Argus Control Systems, Ltd."
            Case 94
                Return "Kyuki Corporation"
            Case 95
                Return "Richards-Zeta Building Intelligence, Inc."
            Case 96
                Return "Scientech R&D, Inc."
            Case 97
                Return "VCI Controls, Inc."
            Case 98
                ' Six results begin with this first word: codes 98, 129, 203, 399, 551 and 647.
                ' Code 189 has the same word in second position, so Contains on that word matches
                ' seven codes while StartsWith matches six.
                Return "Toshiba Corporation"
            Case 99
                ' At 78 characters this is one of the longest results in the table, and code 952's
                ' is one character longer. Any display, column or stored field that takes
                ' getVendorName output must allow at least 79 characters to avoid truncating these
                ' two.
                Return "Mitsubishi Electric Corporation Air Conditioning & Refrigeration Systems Works"
            Case 100
                Return "Custom Mechanical Equipment, LLC"
            Case 101
                Return "ClimateMaster"
            Case 102
                Return "ICP Panel-Tec, Inc."
            Case 103
                Return "D-Tek Controls"
            Case 104
                Return "NEC Engineering, Ltd."
            Case 105
                Return "PRIVA BV"
            Case 106
                Return "Meidensha Corporation"
            Case 107
                Return "JCI Systems Integration Services"
            Case 108
                Return "Freedom Corporation"
            Case 109
                Return "Neuberger Gebäudeautomation GmbH"
            Case 110
                ' This result starts with a lowercase letter, as do several later ones (codes 413,
                ' 585, 1046 and 1181's neighbours among them). Under an ordinal sort every
                ' uppercase letter, 65 to 90, comes before every lowercase letter, 97 to 122, so
                ' these names land after all capitalized names. A culture-aware sort places them
                ' among their own initial letter.
                Return "eZi Controls"
            Case 111
                Return "Leviton Manufacturing"
            Case 112
                ' This result and code 144's share their first and last words, but code 144 has an
                ' extra word between them. Contains on this exact two-word text matches only code
                ' 112, while StartsWith on the first word alone matches both codes.
                Return "Fujitsu Limited"
            Case 113
                ' This note opens with "(Formerly" and a space, while codes 7, 22 and 124 use the
                ' same word followed by a colon. Splitting on the colon form misses this entry.
                ' The company word inside the parentheses also appears in codes 683 and 1193, so
                ' Contains on it matches three codes.
                Return "Vertiv (Formerly Emerson Network Power)"
            Case 114
                Return "S. A. Armstrong, Ltd."
            Case 115
                Return "Visonet AG"
            Case 116
                Return "M&M Systems, Inc."
            Case 117
                Return "Custom Software Engineering"
            Case 118
                Return "Nittan Company, Limited"
            Case 119
                Return "Elutions Inc. (Wizcon Systems SAS)"
            Case 120
                Return "Pacom Systems Pty., Ltd."
            Case 121
                Return "Unico, Inc."
            Case 122
                Return "Ebtron, Inc."
            Case 123
                Return "Scada Engine"
            Case 124
                Return "Lenze Americas (Formerly: AC Technology Corporation)"
            Case 125
                Return "Eagle Technology"
            Case 126
                Return "Data Aire, Inc."
            Case 127
                ' Contains with an ordinal comparison on this result's first word matches codes
                ' 73, 127, 788 and 808. It also matches code 1166, whose first word contains the
                ' same three capital letters inside a longer word, so a word search needs boundary
                ' checks to avoid that hit.
                Return "ABB, Inc."
            Case 128
                Return "Transbit Sp. z o. o."
            Case 129
                Return "Toshiba Carrier Corporation"
            Case 130
                Return "Shenzhen Junzhi Hi-Tech Co., Ltd."
            Case 131
                Return "Tokai Soft"
            Case 132
                Return "Blue Ridge Technologies"
            Case 133
                Return "Veris Industries"
            Case 134
                Return "Centaurus Prime"
            Case 135
                Return "Sand Network Systems"
            Case 136
                Return "Regulvar, Inc."
            Case 137
                Return "AFDtek Division of Fastek International Inc."
            Case 138
                Return "PowerCold Comfort Air Solutions, Inc."
            Case 139
                Return "I Controls"
            Case 140
                Return "Viconics Electronics, Inc."
            Case 141
                Return "Yaskawa America, Inc."
            Case 142
                ' This result and code 877's share the first word. The next word differs in case
                ' and in a trailing s, lowercase and singular here but capitalized and plural
                ' there. A prefix test using the first two words therefore matches only one of the
                ' two codes, even under an ignore-case comparison.
                Return "DEOS control systems GmbH"
            Case 143
                Return "Digitale Mess- und Steuersysteme AG"
            Case 144
                Return "Fujitsu General Limited"
            Case 145
                Return "Project Engineering S.r.l."
            Case 146
                ' This result and code 481's share the same first two words. This one ends in a
                ' period and code 481's does not, and code 481 has an extra word before the legal
                ' suffix. A test that removes a fixed suffix by exact text works on one and fails
                ' on the other.
                Return "Sanyo Electric Co., Ltd."
            Case 147
                Return "Integrated Information Systems, Inc."
            Case 148
                Return "Temco Controls, Ltd."
            Case 149
                Return "Airtek International Inc."
            Case 150
                Return "Advantech Corporation"
            Case 151
                Return "Titan Products, Ltd."
            Case 152
                Return "Regel Partners"
            Case 153
                Return "National Environmental Product"
            Case 154
                Return "Unitec Corporation"
            Case 155
                Return "Kanden Engineering Company"
            Case 156
                Return "Messner Gebäudetechnik GmbH"
            Case 157
                Return "Integrated.CH"
            Case 158
                Return "Price Industries"
            Case 159
                Return "SE-Elektronic GmbH"
            Case 160
                Return "Rockwell Automation"
            Case 161
                Return "Enflex Corp."
            Case 162
                Return "ASI Controls"
            Case 163
                Return "SysMik GmbH Dresden"
            Case 164
                Return "HSC Regelungstechnik GmbH"
            Case 165
                Return "Smart Temp Australia Pty. Ltd."
            Case 166
                Return "Cooper Controls"
            Case 167
                Return "Duksan Mecasys Co., Ltd."
            Case 168
                Return "Fuji IT Co., Ltd."
            Case 169
                Return "Vacon Plc"
            Case 170
                Return "Leader Controls"
            Case 171
                Return "Cylon Controls, Ltd."
            Case 172
                Return "Compas"
            Case 173
                Return "Mitsubishi Electric Building Techno-Service Co., Ltd."
            Case 174
                Return "Building Control Integrators"
            Case 175
                Return "ITG Worldwide (M) Sdn Bhd"
            Case 176
                Return "Lutron Electronics Co., Inc."
            Case 177
                Return "Cooper-Atkins Corporation"
            Case 178
                Return "LOYTEC Electronics GmbH"
            Case 179
                Return "ProLon"
            Case 180
                Return "Mega Controls Limited"
            Case 181
                Return "Micro Control Systems, Inc."
            Case 182
                Return "Kiyon, Inc."
            Case 183
                Return "Dust Networks"
            Case 184
                Return "Advanced Building Automation Systems"
            Case 185
                Return "Hermos AG"
            Case 186
                Return "CEZIM"
            Case 187
                Return "Softing"
            Case 188
                Return "Lynxspring, Inc."
            Case 189
                Return "Schneider Toshiba Inverter Europe"
            Case 190
                Return "Danfoss Drives A/S"
            Case 191
                Return "Eaton Corporation"
            Case 192
                Return "Matyca S.A."
            Case 193
                Return "Botech AB"
            Case 194
                Return "Noveo, Inc."
            Case 195
                Return "AMEV"
            Case 196
                Return "Yokogawa Electric Corporation"
            Case 197
                Return "GFR Gesellschaft für Regelungstechnik"
            Case 198
                Return "Exact Logic"
            Case 199
                Return "Mass Electronics Pty Ltd dba Innotech Control Systems Australia"
            Case 200
                Return "Kandenko Co., Ltd."
            Case 201
                Return "DTF, Daten-Technik Fries"
            Case 202
                Return "Klimasoft, Ltd."
            Case 203
                Return "Toshiba Schneider Inverter Corporation"
            Case 204
                Return "Control Applications, Ltd."
            Case 205
                Return "CIMON CO., Ltd."
            Case 206
                Return "Onicon Incorporated"
            Case 207
                Return "Automation Displays, Inc."
            Case 208
                Return "Control Solutions, Inc."
            Case 209
                Return "Remsdaq Limited"
            Case 210
                Return "NTT Facilities, Inc."
            Case 211
                Return "VIPA GmbH"
            Case 212
                Return "TSC21 Association of Japan"
            Case 213
                Return "Strato Automation"
            Case 214
                Return "HRW Limited"
            Case 215
                Return "Lighting Control & Design, Inc."
            Case 216
                Return "Mercy Electronic and Electrical Industries"
            Case 217
                ' Codes 217, 424, 553, 702 and 971 all start with the same first word. Their legal
                ' suffixes differ: this one has no final period, code 424 has no period after its
                ' first abbreviation, and codes 553 and 971 end in a period. Stripping the suffix
                ' with one fixed string therefore fails for some of the five.
                Return "Samsung SDS Co., Ltd"
            Case 218
                Return "Impact Facility Solutions, Inc."
            Case 219
                Return "Aircuity"
            Case 220
                Return "Control Techniques, Ltd."
            Case 221
                Return "OpenGeneral Pty., Ltd."
            Case 222
                Return "WAGO Kontakttechnik GmbH & Co. KG"
            Case 223
                Return "Cerus Industrial"
            Case 224
                Return "Chloride Power Protection Company"
            Case 225
                Return "Computrols, Inc."
            Case 226
                Return "Phoenix Contact GmbH & Co. KG"
            Case 227
                Return "Grundfos Management A/S"
            Case 228
                Return "Ridder Drive Systems"
            Case 229
                Return "Soft Device SDN BHD"
            Case 230
                Return "Integrated Control Technology Limited"
            Case 231
                Return "AIRxpert Systems, Inc."
            Case 232
                Return "Microtrol Limited"
            Case 233
                Return "Red Lion Controls"
            Case 234
                Return "Digital Electronics Corporation"
            Case 235
                Return "Ennovatis GmbH"
            Case 236
                Return "Serotonin Software Technologies, Inc."
            Case 237
                Return "LS Industrial Systems Co., Ltd."
            Case 238
                Return "Square D Company"
            Case 239
                Return "S Squared Innovations, Inc."
            Case 240
                Return "Aricent Ltd."
            Case 241
                Return "EtherMetrics, LLC"
            Case 242
                Return "Industrial Control Communications, Inc."
            Case 243
                Return "Paragon Controls, Inc."
            Case 244
                Return "A. O. Smith Corporation"
            Case 245
                Return "Contemporary Control Systems, Inc."
            Case 246
                Return "Intesis Software SLU"
            Case 247
                Return "Ingenieurgesellschaft N. Hartleb mbH"
            Case 248
                Return "Heat-Timer Corporation"
            Case 249
                Return "Ingrasys Technology, Inc."
            Case 250
                Return "Costerm Building Automation"
            Case 251
                Return "WILO SE"
            Case 252
                Return "Embedia Technologies Corp."
            Case 253
                Return "Technilog"
            Case 254
                Return "HR Controls Ltd. & Co. KG"
            Case 255
                Return "Lennox International, Inc."
            Case 256
                Return "RK-Tec Rauchklappen-Steuerungssysteme GmbH & Co. KG"
            Case 257
                Return "Thermomax, Ltd."
            Case 258
                Return "ELCON Electronic Control, Ltd."
            Case 259
                Return "Larmia Control AB"
            Case 260
                Return "BACnet Stack at SourceForge"
            Case 261
                Return "G4S Security Services A/S"
            Case 262
                Return "Exor International S.p.A."
            Case 263
                Return "Cristal Controles"
            Case 264
                Return "Regin AB"
            Case 265
                Return "Dimension Software, Inc."
            Case 266
                Return "SynapSense Corporation"
            Case 267
                Return "Beijing Nantree Electronic Co., Ltd."
            Case 268
                Return "Camus Hydronics Ltd."
            Case 269
                Return "Kawasaki Heavy Industries, Ltd."
            Case 270
                Return "Critical Environment Technologies"
            Case 271
                Return "ILSHIN IBS Co., Ltd."
            Case 272
                ' This result's first word is in capitals, while code 308's starts with the same
                ' letters in mixed case. An ordinal StartsWith on this word misses code 308, and
                ' an ignore-case StartsWith matches both codes.
                Return "ELESTA Energy Control AG"
            Case 273
                Return "KROPMAN Installatietechniek"
            Case 274
                Return "Baldor Electric Company"
            Case 275
                Return "INGA mbH"
            Case 276
                ' An ordinal StartsWith on this result's first two letters matches codes 276, 441,
                ' 529 and 568, and also code 538, whose longer first word begins with the same
                ' capitals. An ignore-case StartsWith reaches further, to names such as codes 285
                ' and 1129 that start with the same letters in mixed case.
                Return "GE Consumer & Industrial"
            Case 277
                Return "Functional Devices, Inc."
            Case 278
                Return "StudioSC"
            Case 279
                Return "M-System Co., Ltd."
            Case 280
                Return "Yokota Co., Ltd."
            Case 281
                Return "Hitranse Technology Co., LTD"
            Case 282
                Return "Vigilent Corporation"
            Case 283
                Return "Kele, Inc."
            Case 284
                Return "Opera Electronics, Inc."
            Case 285
                Return "Gentec"
            Case 286
                Return "Embedded Science Labs, LLC"
            Case 287
                Return "Parker Hannifin Corporation"
            Case 288
                Return "MaCaPS International Limited"
            Case 289
                Return "Link4 Corporation"
            Case 290
                Return "Romutec Steuer-u. Regelsysteme GmbH"
            Case 291
                Return "Pribusin, Inc."
            Case 292
                Return "Advantage Controls"
            Case 293
                Return "Critical Room Control"
            Case 294
                Return "LEGRAND"
            Case 295
                Return "Tongdy Control Technology Co., Ltd."
            Case 296
                Return "ISSARO Integrierte Systemtechnik"
            Case 297
                Return "Pro-Dev Industries"
            Case 298
                Return "DRI-STEEM"
            Case 299
                Return "Creative Electronic GmbH"
            Case 300
                Return "Swegon AB"
            Case 301
                Return "FIRVENA s.r.o."
            Case 302
                Return "Hitachi Appliances, Inc."
            Case 303
                Return "Real Time Automation, Inc."
            Case 304
                Return "ITEC Hankyu-Hanshin Co."
            Case 305
                Return "Cyrus E&M Engineering Co., Ltd."
            ' Codes 306 and 52 return similar but not identical strings. Grouping by name keeps
            ' them apart even though the text differs only slightly.
            Case 306
                Return "Badger Meter"
            Case 307
                Return "Cirrascale Corporation"
            Case 308
                Return "Elesta GmbH Building Automation"
            Case 309
                ' This one-word result is the start of both code 325's and code 387's results,
                ' which add different legal suffixes. StartsWith on it therefore matches three
                ' codes. Only an exact comparison picks out code 309 alone.
                Return "Securiton"
            Case 310
                Return "OSlsoft, Inc."
            Case 311
                Return "Hanazeder Electronic GmbH"
            Case 312
                Return "Honeywell Security Deutschland, Bramelin GmbH"
            Case 313
                ' Four results begin with this result's first word: codes 7, 9, 22 and 313. This
                ' is the only one of them that continues with a comma and a legal suffix. The
                ' other three start with the same two further words.
                Return "Siemens Industry, Inc."
            Case 314
                Return "ETM Professional Control GmbH"
            Case 315
                Return "Meitav-tec, Ltd."
            Case 316
                Return "Janitza Electronics GmbH"
            Case 317
                Return "MKS Nordhausen"
            Case 318
                Return "De Gier Drive Systems B.V."
            Case 319
                Return "Cypress Envirosystems"
            Case 320
                Return "SMARTron s.r.o."
            Case 321
                Return "Verari Systems, Inc."
            Case 322
                Return "K-W Electronic Service, Inc."
            Case 323
                Return "ALFA-SMART Energy Management"
            Case 324
                Return "Telkonet, Inc."
            Case 325
                Return "Securiton GmbH"
            Case 326
                Return "Cemtrex, Inc."
            Case 327
                Return "Performance Technologies, Inc."
            Case 328
                Return "Xtralis (Aust) Pty Ltd"
            Case 329
                Return "TROX GmbH"
            Case 330
                Return "Beijing Hysine Technology Co., Ltd"
            Case 331
                Return "RCK Controls, Inc."
            Case 332
                ' This result and code 364's share their first two words and differ only in the
                ' legal suffix. Grouping by the text before the last word puts both codes in one
                ' group, and grouping by the whole string keeps them apart.
                Return "Distech Controls SAS"
            Case 333
                Return "Bramelin/Honeywell"
            Case 334
                Return "The S4 Group, Inc."
            ' Code 335 repeats the string returned for code 10. See the note on that case.
            Case 335
                Return "Schneider Electric"
            Case 336
                Return "LHA Systems"
            Case 337
                Return "GHM engineering Group, Inc."
            Case 338
                Return "Cllimalux S.A."
            Case 339
                Return "VAISALA Oyj"
            Case 340
                Return "COMPLEX (Beijing) Technology, Co., LTD."
            Case 341
                Return "SCADAmetrics"
            Case 342
                Return "POWERPEG NSI Limited"
            Case 343
                Return "BACnet Interoperability Testing Services, Inc."
            Case 344
                Return "Teco a.s."
            Case 345
                Return "Plexus Technology, Inc."
            Case 346
                Return "Energy Focus, Inc."
            Case 347
                Return "Powersmiths International Corp."
            Case 348
                Return "Nichibei Co., Ltd."
            Case 349
                Return "HKC Technology Ltd."
            Case 350
                Return "Ovation Networks, Inc."
            Case 351
                Return "Setra Systems"
            Case 352
                Return "AVG Automation"
            Case 353
                Return "ZXC Ltd."
            Case 354
                Return "Byte Sphere"
            Case 355
                Return "Generiton Co., Ltd."
            Case 356
                Return "Holter Regelarmaturen GmbH & Co. KG"
            Case 357
                Return "Bedford Instruments, LLC"
            Case 358
                Return "Standair Inc."
            Case 359
                Return "WEG Automation - R&D"
            Case 360
                ' This result and code 179's differ only in the case of one letter in the first
                ' word, and this one adds further words. An ordinal StartsWith on code 179's text
                ' does not match here. An ignore-case StartsWith does, so the choice of comparison
                ' decides whether the two codes group together.
                Return "Prolon Control Systems ApS"
            Case 361
                Return "Inneasoft"
            Case 362
                Return "ConneXSoft GmbH"
            Case 363
                Return "CEAG Notlichtsysteme GmbH"
            Case 364
                Return "Distech Controls Inc."
            Case 365
                Return "Industrial Technology Research Institute"
            Case 366
                Return "ICONICS, Inc."
            Case 367
                Return "IQ Controls s.c."
            Case 368
                Return "OJ Electronics A/S"
            Case 369
                Return "Rolbit Ltd."
            Case 370
                Return "Synapsys Solutions Ltd."
            Case 371
                Return "ACME Engineering Prod. Ltd."
            Case 372
                Return "Zener Electric Pty, Ltd."
            Case 373
                Return "Selectronix, Inc."
            Case 374
                Return "Gorbet & Banerjee, LLC."
            Case 375
                Return "IME"
            Case 376
                Return "Stephen H. Dawson Computer Service"
            Case 377
                Return "Accutrol, LLC"
            Case 378
                ' This result shares its first 13 characters with the string used for codes 10 and
                ' 335, and diverges at the 14th character. A prefix search of 13 characters or
                ' fewer matches all three codes, and one of 14 or more separates them.
                Return "Schneider Elektronik GmbH"
            Case 379
                Return "Alpha-Inno Tec GmbH"
            Case 380
                Return "ADMMicro, Inc."
            Case 381
                Return "Greystone Energy Systems, Inc."
            Case 382
                Return "CAP Technologie"
            Case 383
                Return "KeRo Systems"
            Case 384
                Return "Domat Control System s.r.o."
            Case 385
                Return "Efektronics Pty. Ltd."
            Case 386
                Return "Hekatron Vertriebs GmbH"
            Case 387
                Return "Securiton AG"
            Case 388
                Return "Carlo Gavazzi Controls SpA"
            Case 389
                Return "Chipkin Automation Systems"
            Case 390
                Return "Savant Systems, LLC"
            Case 391
                Return "Simmtronic Lighting Controls"
            Case 392
                Return "Abelko Innovation AB"
            Case 393
                Return "Seresco Technologies Inc."
            Case 394
                Return "IT Watchdogs"
            Case 395
                Return "Automation Assist Japan Corp."
            Case 396
                Return "Thermokon Sensortechnik GmbH"
            Case 397
                Return "EGauge Systems, LLC"
            Case 398
                Return "Quantum Automation (ASIA) PTE, Ltd."
            Case 399
                Return "Toshiba Lighting & Technology Corp."
            Case 400
                ' This result contains two non-ASCII letters. Writing it through Encoding.ASCII
                ' replaces each of them with a question mark, so the stored text no longer equals
                ' the value getVendorName returns. Output that must round-trip these names needs
                ' an encoding such as UTF-8.
                Return "SPIN Engenharia de Automação Ltda."
            Case 401
                Return "Logistics Systems & Software Services India PVT. Ltd."
            Case 402
                Return "Delta Controls Integration Products"
            Case 403
                Return "Focus Media"
            Case 404
                Return "LUMEnergi Inc."
            Case 405
                Return "Kara Systems"
            Case 406
                Return "RF Code, Inc."
            Case 407
                Return "Fatek Automation Corp."
            Case 408
                Return "JANDA Software Company, LLC"
            Case 409
                Return "Open System Solutions Limited"
            Case 410
                Return "Intelec Systems PTY Ltd."
            Case 411
                Return "Ecolodgix, LLC"
            Case 412
                Return "Douglas Lighting Controls"
            Case 413
                Return "iSAtech GmbH"
            Case 414
                Return "AREAL"
            Case 415
                Return "Beckhoff Automation"
            Case 416
                Return "IPAS GmbH"
            Case 417
                Return "KE2 Therm Solutions"
            Case 418
                Return "Base2Products"
            Case 419
                Return "DTL Controls, LLC"
            Case 420
                Return "INNCOM International, Inc."
            Case 421
                Return "BTR Netcom GmbH"
            Case 422
                ' This result ends in "Inc" without a period, as does code 507's. Code 5 and many
                ' others end in "Inc." with one. An exact test for the dotted suffix therefore
                ' misses these two names, and a test for the bare letters matches both styles.
                Return "Greentrol Automation, Inc"
            Case 423
                Return "BELIMO Automation AG"
            Case 424
                Return "Samsung Heavy Industries Co, Ltd"
            Case 425
                Return "Triacta Power Technologies, Inc."
            Case 426
                Return "Globestar Systems"
            Case 427
                Return "MLB Advanced Media, LP"
            Case 428
                Return "SWG Stuckmann Wirtschaftliche Gebäudesysteme GmbH"
            Case 429
                Return "SensorSwitch"
            Case 430
                Return "Multitek Power Limited"
            Case 431
                Return "Aquametro AG"
            Case 432
                Return "LG Electronics Inc."
            Case 433
                Return "Electronic Theatre Controls, Inc."
            Case 434
                Return "Mitsubishi Electric Corporation Nagoya Works"
            Case 435
                Return "Delta Electronics, Inc."
            Case 436
                Return "Elma Kurtalj, Ltd."
            Case 437
                ' The three words after this result's first word also appear in codes 78, 526 and
                ' 922. Contains on that phrase therefore returns four codes, and they fall into
                ' two groups by first word. This one and code 922 share a 21-character prefix and
                ' differ only in the legal suffix.
                Return "Tyco Fire & Security GmbH"
            Case 438
                Return "Nedap Security Management"
            Case 439
                Return "ESC Automation Inc."
            Case 440
                Return "DSP4YOU Ltd."
            Case 441
                Return "GE Sensing and Inspection Technologies"
            Case 442
                Return "Embedded Systems SIA"
            Case 443
                Return "BEFEGA GmbH"
            Case 444
                Return "Baseline Inc."
            Case 445
                Return "Key2Act"
            Case 446
                Return "OEMCtrl"
            Case 447
                Return "Clarkson Controls Limited"
            Case 448
                Return "Rogerwell Control System Limited"
            Case 449
                Return "SCL Elements"
            Case 450
                ' This is the comma-free twin of code 90's result. An equality test tells them
                ' apart, and any normalization that removes commas merges them into one name.
                Return "Hitachi Ltd."
            Case 451
                ' This result and code 1206's share only the first word. StartsWith on that word
                ' matches both codes, while their second words differ from the first letter after
                ' the space.
                Return "Newron System SA"
            Case 452
                Return "BEVECO Gebouwautomatisering BV"
            Case 453
                Return "Streamside Solutions"
            Case 454
                Return "Yellowstone Soft"
            Case 455
                Return "Oztech Intelligent Systems Pty Ltd."
            Case 456
                Return "Novelan GmbH"
            Case 457
                Return "Flexim Americas Corporation"
            Case 458
                Return "ICP DAS Co., Ltd."
            Case 459
                Return "CARMA Industries Inc."
            Case 460
                Return "Log-One Ltd."
            Case 461
                Return "TECO Electric & Machinery Co., Ltd."
            Case 462
                Return "ConnectEx, Inc."
            Case 463
                Return "Turbo DDC Südwest"
            Case 464
                Return "Quatrosense Environmental Ltd."
            Case 465
                Return "Fifth Light Technology Ltd."
            Case 466
                Return "Scientific Solutions, Ltd."
            Case 467
                Return "Controller Area Network Solutions (M) Sdn Bhd"
            Case 468
                ' This result uses a spaced hyphen between two parts of the name. The same spaced
                ' hyphen appears in codes 359, 528, 929 and 1220. Splitting a result on that
                ' separator to pull out a short name cuts each of these into two pieces, though
                ' they are single entries.
                Return "RESOL - Elektronische Regelungen GmbH"
            Case 469
                Return "RPBUS LLC"
            Case 470
                Return "BRS Sistemas Eletronicos"
            Case 471
                Return "WindowMaster A/S"
            Case 472
                Return "Sunlux Technologies Ltd."
            Case 473
                Return "Measurlogic"
            Case 474
                Return "Frimat GmbH"
            Case 475
                Return "Spirax Sarco"
            Case 476
                Return "Luxtron"
            Case 477
                Return "Raypak Inc"
            ' Code 478 repeats the string returned for code 58.
            Case 478
                Return "Air Monitor Corporation"
            Case 479
                Return "Regler Och Webbteknik Sverige (ROWS)"
            Case 480
                Return "Intelligent Lighting Controls Inc."
            Case 481
                Return "Sanyo Electric Industry Co., Ltd"
            Case 482
                Return "E-Mon Energy Monitoring Products"
            Case 483
                Return "Digital Control Systems"
            Case 484
                Return "ATI Airtest Technologies, Inc."
            Case 485
                Return "SCS SA"
            Case 486
                Return "HMS Industrial Networks AB"
            Case 487
                Return "Shenzhen Universal Intellisys Co Ltd"
            Case 488
                Return "EK Intellisys Sdn Bhd"
            Case 489
                Return "SysCom"
            Case 490
                Return "Firecom, Inc."
            Case 491
                Return "ESA Elektroschaltanlagen Grimma GmbH"
            Case 492
                Return "Kumahira Co Ltd"
            Case 493
                Return "Hotraco"
            Case 494
                Return "SABO Elektronik GmbH"
            Case 495
                ' This result contains an ASCII apostrophe, unlike the typographic one in code 21.
                ' DataTable.Select and other filter or SQL text delimit strings with single
                ' quotes, so a filter built by pasting in this name breaks unless each apostrophe
                ' is doubled first.
                Return "Equip'Trans"
            Case 496
                Return "Temperature Control Specialities Co., Inc (TCS)"
            Case 497
                Return "FlowCon International A/S"
            Case 498
                Return "ThyssenKrupp Elevator Americas"
            Case 499
                Return "Abatement Technologies"
            Case 500
                Return "Continental Control Systems, LLC"
            Case 501
                Return "WISAG Automatisierungstechnik GmbH & Co KG"
            Case 502
                Return "EasyIO"
            Case 503
                Return "EAP-Electric GmbH"
            Case 504
                Return "Hardmeier"
            Case 505
                Return "Mircom Group of Companies"
            Case 506
                Return "Quest Controls"
            Case 507
                Return "Mestek, Inc"
            Case 508
                Return "Pulse Energy"
            Case 509
                Return "Tachikawa Corporation"
            Case 510
                Return "University of Nebraska-Lincoln"
            Case 511
                Return "Redwood Systems"
            Case 512
                Return "PASStec Industrie-Elektronik GmbH"
            Case 513
                Return "NgEK, Inc."
            Case 514
                Return "t-mac Technologies"
            Case 515
                Return "Jireh Energy Tech Co., Ltd."
            Case 516
                Return "Enlighted Inc."
            Case 517
                Return "El-Piast Sp. Z o.o"
            Case 518
                Return "NetxAutomation Software GmbH"
            Case 519
                Return "Invertek Drives"
            Case 520
                Return "Deutschmann Automation GmbH & Co. KG"
            Case 521
                Return "EMU Electronic AG"
            Case 522
                Return "Phaedrus Limited"
            Case 523
                Return "Sigmatek GmbH & Co KG"
            Case 524
                Return "Marlin Controls"
            Case 525
                Return "Circutor, SA"
            Case 526
                Return "UTC Fire & Security"
            Case 527
                Return "DENT Instruments, Inc."
            Case 528
                Return "FHP Manufacturing Company - Bosch Group"
            Case 529
                Return "GE Intelligent Platforms"
            Case 530
                Return "Inner Range Pty Ltd"
            Case 531
                Return "GLAS Energy Technology"
            Case 532
                Return "MSR-Electronic-GmbH"
            Case 533
                Return "Energy Control Systems, Inc."
            Case 534
                Return "EMT Controls"
            Case 535
                Return "Daintree Networks Inc."
            Case 536
                Return "EURO ICC d.o.o"
            Case 537
                Return "TE Connectivity Energy"
            Case 538
                Return "GEZE GmbH"
            Case 539
                Return "NEC Corporation"
            Case 540
                Return "Ho Cheung International Company Limited"
            Case 541
                Return "Sharp Manufacturing Systems Corporation"
            Case 542
                Return "DOT CONTROLS a.s."
            Case 543
                ' This result has 11 characters, one of which is a single ae ligature letter. In
                ' UTF-8 that letter takes two bytes, so the encoded name is 12 bytes. A byte limit
                ' sized from String.Length alone is therefore one byte short for this entry.
                Return "BeaconMedæs"
            Case 544
                Return "Midea Commercial Aircon"
            Case 545
                Return "WattMaster Controls"
            Case 546
                Return "Kamstrup A/S"
            Case 547
                Return "CA Computer Automation GmbH"
            Case 548
                Return "Laars Heating Systems Company"
            Case 549
                Return "Hitachi Systems, Ltd."
            Case 550
                Return "Fushan AKE Electronic Engineering Co., Ltd."
            Case 551
                Return "Toshiba International Corporation"
            Case 552
                Return "Starman Systems, LLC"
            Case 553
                Return "Samsung Techwin Co., Ltd."
            Case 554
                Return "ISAS-Integrated Switchgear and Systems P/L"
            ' Codes 555, 666, 777, 888, 911, 999 and 1111 all return the same reserved-code text.
            ' A device reporting any of them shows an identical name, so the numeric VendorID is
            ' the only way to tell them apart.
            Case 555
                Return "Reserved for ASHRAE"
            Case 556
                Return "Obvius"
            Case 557
                Return "Marek Guzik"
            Case 558
                Return "Vortek Instruments, LLC"
            Case 559
                Return "Universal Lighting Technologies"
            Case 560
                Return "Myers Power Products, Inc."
            Case 561
                Return "Vector Controls GmbH"
            Case 562
                Return "Crestron Electronics, Inc."
            Case 563
                Return "A&E Controls Limited"
            Case 564
                Return "Projektomontaza A.D."
            Case 565
                Return "Freeaire Refrigeration"
            Case 566
                Return "Aqua Cooler Pty Limited"
            Case 567
                Return "Basic Controls"
            Case 568
                Return "GE Measurement and Control Solutions Advanced Sensors"
            Case 569
                Return "EQUAL Networks"
            Case 570
                Return "Millennial Net"
            Case 571
                Return "APLI Ltd"
            Case 572
                Return "Electro Industries/GaugeTech"
            Case 573
                Return "SangMyung University"
            Case 574
                Return "Coppertree Analytics, Inc."
            Case 575
                Return "CoreNetiX GmbH"
            Case 576
                Return "Acutherm"
            Case 577
                Return "Dr. Riedel Automatisierungstechnik GmbH"
            Case 578
                Return "Shina System Co., Ltd"
            Case 579
                Return "Iqapertus"
            Case 580
                Return "PSE Technology"
            Case 581
                Return "BA Systems"
            Case 582
                Return "BTICINO"
            Case 583
                Return "Monico, Inc."
            Case 584
                Return "iCue"
            Case 585
                Return "tekmar Control Systems Ltd."
            Case 586
                Return "Control Technology Corporation"
            Case 587
                Return "GFAE GmbH"
            Case 588
                Return "BeKa Software GmbH"
            Case 589
                Return "Isoil Industria SpA"
            Case 590
                Return "Home Systems Consulting SpA"
            Case 591
                Return "Socomec"
            Case 592
                Return "Everex Communications, Inc."
            Case 593
                Return "Ceiec Electric Technology"
            Case 594
                Return "Atrila GmbH"
            Case 595
                Return "WingTechs"
            Case 596
                Return "Shenzhen Mek Intellisys Pte Ltd."
            Case 597
                Return "Nestfield Co., Ltd."
            Case 598
                Return "Swissphone Telecom AG"
            Case 599
                Return "PNTECH JSC"
            Case 600
                Return "Horner APG, LLC"
            Case 601
                Return "PVI Industries, LLC"
            Case 602
                Return "Ela-compil"
            Case 603
                Return "Pegasus Automation International LLC"
            Case 604
                Return "Wight Electronic Services Ltd."
            Case 605
                Return "Marcom"
            Case 606
                Return "Exhausto A/S"
            Case 607
                Return "Dwyer Instruments, Inc."
            Case 608
                Return "Link GmbH"
            Case 609
                Return "Oppermann Regelgerate GmbH"
            Case 610
                Return "NuAire, Inc."
            Case 611
                Return "Nortec Humidity, Inc."
            Case 612
                Return "Bigwood Systems, Inc."
            Case 613
                Return "Enbala Power Networks"
            Case 614
                Return "Inter Energy Co., Ltd."
            Case 615
                Return "ETC"
            Case 616
                Return "COMELEC S.A.R.L"
            Case 617
                Return "Pythia Technologies"
            Case 618
                Return "TrendPoint Systems, Inc."
            Case 619
                Return "AWEX"
            Case 620
                Return "Eurevia"
            Case 621
                Return "Kongsberg E-lon AS"
            Case 622
                Return "FlaktWoods"
            Case 623
                Return "E + E Elektronik GES M.B.H."
            Case 624
                Return "ARC Informatique"
            Case 625
                Return "SKIDATA AG"
            Case 626
                Return "WSW Solutions"
            Case 627
                Return "Trefon Electronic GmbH"
            Case 628
                Return "Dongseo System"
            Case 629
                Return "Kanontec Intelligence Technology Co., Ltd."
            Case 630
                Return "EVCO S.p.A."
            Case 631
                Return "Accuenergy (Canada) Inc."
            Case 632
                Return "SoftDEL"
            Case 633
                Return "Orion Energy Systems, Inc."
            Case 634
                Return "Roboticsware"
            Case 635
                Return "DOMIQ Sp. z o.o."
            Case 636
                Return "Solidyne"
            Case 637
                Return "Elecsys Corporation"
            Case 638
                Return "Conditionaire International Pty. Limited"
            Case 639
                Return "Quebec, Inc."
            Case 640
                Return "Homerun Holdings"
            Case 641
                Return "Murata Americas"
            Case 642
                Return "Comptek"
            Case 643
                Return "Westco Systems, Inc."
            Case 644
                Return "Advancis Software & Services GmbH"
            Case 645
                Return "Intergrid, LLC"
            Case 646
                Return "Markerr Controls, Inc."
            Case 647
                Return "Toshiba Elevator and Building Systems Corporation"
            Case 648
                Return "Spectrum Controls, Inc."
            Case 649
                Return "Mkservice"
            Case 650
                Return "Fox Thermal Instruments"
            Case 651
                Return "SyxthSense Ltd"
            Case 652
                Return "DUHA System S R.O."
            Case 653
                Return "NIBE"
            Case 654
                Return "Melink Corporation"
            Case 655
                Return "Fritz-Haber-Institut"
            Case 656
                Return "MTU Onsite Energy GmbH, Gas Power Systems"
            Case 657
                Return "Omega Engineering, Inc."
            Case 658
                Return "Avelon"
            Case 659
                Return "Ywire Technologies, Inc."
            Case 660
                Return "M.R. Engineering Co., Ltd."
            Case 661
                Return "Lochinvar, LLC"
            Case 662
                Return "Sontay Limited"
            Case 663
                Return "GRUPA Slawomir Chelminski"
            Case 664
                Return "Arch Meter Corporation"
            Case 665
                Return "Senva, Inc."
            ' This is the same reserved-code text as code 555. The identical string comes back for
            ' every code in that group.
            Case 666
                Return "Reserved for ASHRAE"
            Case 667
                Return "FM-Tec"
            Case 668
                Return "Systems Specialists, Inc."
            Case 669
                Return "SenseAir"
            Case 670
                Return "AB IndustrieTechnik Srl"
            Case 671
                Return "Cortland Research, LLC"
            Case 672
                Return "MediaView"
            Case 673
                Return "VDA Elettronica"
            Case 674
                Return "CSS, Inc."
            Case 675
                Return "Tek-Air Systems, Inc."
            Case 676
                Return "ICDT"
            Case 677
                Return "The Armstrong Monitoring Corporation"
            Case 678
                Return "DIXELL S.r.l"
            Case 679
                Return "Lead System, Inc."
            Case 680
                Return "ISM EuroCenter S.A."
            Case 681
                Return "TDIS"
            Case 682
                Return "Trade FIDES"
            Case 683
                Return "Knürr GmbH (Emerson Network Power)"
            Case 684
                Return "Resource Data Management"
            Case 685
                Return "Abies Technology, Inc."
            Case 686
                Return "UAB Komfovent"
            Case 687
                Return "MIRAE Electrical Mfg. Co., Ltd."
            Case 688
                Return "HunterDouglas Architectural Projects Scandinavia ApS"
            Case 689
                Return "RUNPAQ Group Co., Ltd"
            Case 690
                Return "Unicard SA"
            Case 691
                Return "IE Technologies"
            Case 692
                Return "Ruskin Manufacturing"
            Case 693
                Return "Calon Associates Limited"
            Case 694
                Return "Contec Co., Ltd."
            Case 695
                Return "iT GmbH"
            Case 696
                Return "Autani Corporation"
            Case 697
                Return "Christian Fortin"
            Case 698
                Return "HDL"
            Case 699
                Return "IPID Sp. Z.O.O Limited"
            Case 700
                Return "Fuji Electric Co., Ltd"
            Case 701
                Return "View, Inc."
            Case 702
                Return "Samsung S1 Corporation"
            Case 703
                Return "New Lift"
            Case 704
                Return "VRT Systems"
            Case 705
                Return "Motion Control Engineering, Inc."
            Case 706
                Return "Weiss Klimatechnik GmbH"
            Case 707
                Return "Elkon"
            Case 708
                Return "Eliwell Controls S.r.l."
            Case 709
                Return "Japan Computer Technos Corp"
            Case 710
                Return "Rational Network ehf"
            Case 711
                Return "Magnum Energy Solutions, LLC"
            Case 712
                Return "MelRok"
            Case 713
                Return "VAE Group"
            Case 714
                Return "LGCNS"
            Case 715
                Return "Berghof Automationstechnik GmbH"
            Case 716
                Return "Quark Communications, Inc."
            Case 717
                Return "Sontex"
            Case 718
                Return "mivune AG"
            Case 719
                Return "Panduit"
            Case 720
                Return "Smart Controls, LLC"
            Case 721
                Return "Compu-Aire, Inc."
            Case 722
                Return "Sierra"
            Case 723
                Return "ProtoSense Technologies"
            Case 724
                Return "Eltrac Technologies Pvt Ltd"
            Case 725
                Return "Bektas Invisible Controls GmbH"
            Case 726
                Return "Entelec"
            Case 727
                Return "INNEXIV"
            Case 728
                Return "Covenant"
            Case 729
                Return "Davitor AB"
            Case 730
                Return "TongFang Technovator"
            Case 731
                Return "Building Robotics, Inc."
            Case 732
                Return "HSS-MSR UG"
            Case 733
                Return "FramTack LLC"
            Case 734
                Return "B. L. Acoustics, Ltd."
            Case 735
                Return "Traxxon Rock Drills, Ltd"
            Case 736
                Return "Franke"
            Case 737
                Return "Wurm GmbH & Co"
            Case 738
                Return "AddENERGIE"
            Case 739
                Return "Mirle Automation Corporation"
            Case 740
                Return "Ibis Networks"
            Case 741
                Return "ID-KARTA s.r.o."
            Case 742
                Return "Anaren, Inc."
            Case 743
                Return "Span, Incorporated"
            Case 744
                Return "Bosch Thermotechnology Corp"
            Case 745
                Return "DRC Technology S.A."
            Case 746
                ' Several results begin with this result's first word, for example codes 746, 761,
                ' 949 and 1286. Others carry the same word inside parentheses, such as codes 1005
                ' and 1088. StartsWith on the word finds only the first group, and Contains finds
                ' both groups.
                Return "Shanghai Energy Building Technology Co, Ltd"
            Case 747
                Return "Fraport AG"
            Case 748
                Return "Flowgroup"
            Case 749
                Return "Skytron Energy, GmbH"
            Case 750
                Return "ALTEL Wicha, Golda Sp. J."
            Case 751
                Return "Drupal"
            Case 752
                Return "Axiomatic Technology, Ltd"
            Case 753
                Return "Bohnke + Partner"
            Case 754
                Return "Function1"
            Case 755
                Return "Optergy Pty, Ltd"
            Case 756
                Return "LSI Virticus"
            Case 757
                Return "Konzeptpark GmbH"
            Case 758
                Return "Hubbell Building Automation, Inc."
            Case 759
                Return "eCurv, Inc."
            Case 760
                Return "Agnosys GmbH"
            Case 761
                Return "Shanghai Sunfull Automation Co., LTD"
            Case 762
                Return "Kurz Instruments, Inc."
            Case 763
                Return "Cias Elettronica S.r.l."
            Case 764
                Return "Multiaqua, Inc."
            Case 765
                Return "BlueBox"
            Case 766
                Return "Sensidyne"
            Case 767
                Return "Viessmann Elektronik GmbH"
            Case 768
                Return "ADFweb.com srl"
            Case 769
                Return "Gaylord Industries"
            Case 770
                Return "Majur Ltd."
            Case 771
                Return "Shanghai Huilin Technology Co., Ltd."
            Case 772
                Return "Exotronic"
            Case 773
                Return "SAFECONTROL s.r.o."
            Case 774
                Return "Amatis"
            Case 775
                Return "Universal Electric Corporation"
            Case 776
                Return "iBACnet"
            Case 777
                Return "Reserved for ASHRAE"
            Case 778
                Return "Smartrise Engineering, Inc."
            Case 779
                Return "Miratron, Inc."
            Case 780
                Return "SmartEdge"
            Case 781
                Return "Mitsubishi Electric Australia Pty Ltd"
            Case 782
                Return "Triangle Research International Ptd Ltd"
            Case 783
                Return "Produal Oy"
            Case 784
                Return "Milestone Systems A/S"
            Case 785
                Return "Trustbridge"
            Case 786
                Return "Feedback Solutions"
            Case 787
                Return "IES"
            Case 788
                Return "ABB Power Protection SA"
            Case 789
                Return "Riptide IO"
            Case 790
                Return "Messerschmitt Systems AG"
            Case 791
                Return "Dezem Energy Controlling"
            Case 792
                Return "MechoSystems"
            Case 793
                Return "evon GmbH"
            Case 794
                Return "CS Lab GmbH"
            Case 795
                ' This result begins with digits, like code 1181's. A check on whether the first
                ' character is a digit therefore cannot tell the Case Else fallback from a listed
                ' name. Comparing the whole result with VendorID.ToString() makes the distinction
                ' correctly, because this string is not 795.
                Return "8760 Enterprises, Inc."
            Case 796
                Return "Touche Controls"
            Case 797
                Return "Ontrol Teknik Malzeme San. ve Tic. A.S."
            Case 798
                Return "Uni Control System Sp. Z o.o."
            Case 799
                Return "Weihai Ploumeter Co., Ltd"
            Case 800
                Return "Elcom International Pvt. Ltd"
            Case 801
                Return "Signify"
            Case 802
                Return "AutomationDirect"
            Case 803
                Return "Paragon Robotics"
            Case 804
                Return "SMT System & Modules Technology AG"
            Case 805
                Return "Radix IoT LLC"
            Case 806
                Return "CMR Controls Ltd"
            Case 807
                Return "Innovari, Inc."
            Case 808
                Return "ABB Control Products"
            Case 809
                Return "Gesellschaft fur Gebäudeautomation mbH"
            Case 810
                Return "RODI Systems Corp."
            Case 811
                Return "Nextek Power Systems"
            Case 812
                Return "Creative Lighting"
            Case 813
                Return "WaterFurnace International"
            Case 814
                Return "Mercury Security"
            Case 815
                Return "Hisense (Shandong) Air-Conditioning Co., Ltd."
            Case 816
                Return "Layered Solutions, Inc."
            Case 817
                Return "Leegood Automatic System, Inc."
            Case 818
                Return "Shanghai Restar Technology Co., Ltd."
            Case 819
                Return "Reimann Ingenieurbüro"
            Case 820
                Return "LynTec"
            Case 821
                Return "HTP"
            Case 822
                Return "Elkor Technologies, Inc."
            Case 823
                Return "Bentrol Pty Ltd"
            Case 824
                Return "Team-Control Oy"
            Case 825
                Return "NextDevice, LLC"
            Case 826
                Return "Global Control 5 S.A."
            Case 827
                Return "King I Electronics Co., Ltd"
            Case 828
                Return "SAMDAV"
            Case 829
                Return "Next Gen Industries Pvt. Ltd."
            Case 830
                Return "Entic LLC"
            Case 831
                Return "ETAP"
            Case 832
                Return "Moralle Electronics Limited"
            Case 833
                Return "Leicom AG"
            Case 834
                Return "Watts Regulator Company"
            Case 835
                Return "S.C. Orbtronics S.R.L."
            Case 836
                Return "Gaussan Technologies"
            Case 837
                Return "WEBfactory GmbH"
            Case 838
                Return "Ocean Controls"
            Case 839
                Return "Messana Air-Ray Conditioning s.r.l."
            Case 840
                Return "Hangzhou BATOWN Technology Co. Ltd."
            Case 841
                Return "Reasonable Controls"
            Case 842
                Return "Servisys, Inc."
            Case 843
                Return "halstrup-walcher GmbH"
            Case 844
                Return "SWG Automation Fuzhou Limited"
            Case 845
                Return "KSB Aktiengesellschaft"
            Case 846
                Return "Hybryd Sp. z o.o."
            Case 847
                Return "Helvatron AG"
            Case 848
                Return "Oderon Sp. Z.O.O."
            Case 849
                Return "mikolab"
            Case 850
                Return "Exodraft"
            Case 851
                Return "Hochhuth GmbH"
            Case 852
                Return "Integrated System Technologies Ltd."
            Case 853
                Return "Shanghai Cellcons Controls Co., Ltd"
            Case 854
                Return "Emme Controls, LLC"
            Case 855
                Return "Field Diagnostic Services, Inc."
            Case 856
                Return "Ges Teknik A.S."
            Case 857
                Return "Global Power Products, Inc."
            Case 858
                Return "Option NV"
            Case 859
                Return "BV-Control AG"
            Case 860
                Return "Sigren Engineering AG"
            Case 861
                Return "Shanghai Jaltone Technology Co., Ltd."
            Case 862
                Return "MaxLine Solutions Ltd"
            Case 863
                Return "Kron Instrumentos Elétricos Ltda"
            Case 864
                Return "Thermo Matrix"
            Case 865
                Return "Infinite Automation Systems, Inc."
            Case 866
                Return "Vantage"
            Case 867
                Return "Elecon Measurements Pvt Ltd"
            Case 868
                Return "TBA"
            Case 869
                Return "Carnes Company"
            Case 870
                Return "Harman Professional"
            Case 871
                Return "Nenutec Asia Pacific Pte Ltd"
            Case 872
                Return "Gia NV"
            Case 873
                Return "Kepware Tehnologies"
            Case 874
                Return "Temperature Electronics Ltd"
            Case 875
                Return "Packet Power"
            Case 876
                Return "Project Haystack Corporation"
            Case 877
                Return "DEOS Controls Americas Inc."
            Case 878
                Return "Senseware Inc"
            Case 879
                Return "MST Systemtechnik AG"
            Case 880
                Return "Lonix Ltd"
            Case 881
                Return "GMC-I Messtechnik GmbH"
            Case 882
                Return "Aviosys International Inc."
            Case 883
                Return "Efficient Building Automation Corp."
            Case 884
                Return "Accutron Instruments Inc."
            Case 885
                Return "Vermont Energy Control Systems LLC"
            Case 886
                Return "DCC Dynamics"
            Case 887
                Return "B.E.G. Brück Electronic GmbH"
            Case 888
                Return "Reserved for ASHRAE"
            Case 889
                Return "NGBS Hungary Ltd."
            Case 890
                Return "ILLUM Technology, LLC"
            Case 891
                Return "Delta Controls Germany Limited"
            Case 892
                Return "S+T Service & Technique S.A."
            Case 893
                Return "SimpleSoft"
            Case 894
                Return "Altair Engineering"
            Case 895
                Return "EZEN Solution Inc."
            Case 896
                Return "Fujitec Co. Ltd."
            Case 897
                Return "Terralux"
            Case 898
                Return "Annicom"
            Case 899
                Return "Bihl+Wiedemann GmbH"
            Case 900
                Return "Draper, Inc."
            Case 901
                Return "Schüco International KG"
            Case 902
                Return "Otis Elevator Company"
            Case 903
                Return "Fidelix Oy"
            Case 904
                Return "RAM GmbH Mess- und Regeltechnik"
            Case 905
                Return "WEMS"
            Case 906
                Return "Ravel Electronics Pvt Ltd"
            Case 907
                Return "OmniMagni"
            Case 908
                Return "Echelon"
            Case 909
                Return "Intellimeter Canada, Inc."
            Case 910
                Return "Bithouse Oy"
            Case 911
                Return "Reserved for ASHRAE"
            Case 912
                Return "BuildPulse"
            Case 913
                ' Digits also appear in the middle of this name. A test that treats any result
                ' containing digits as an unlisted code misclassifies it, along with codes 702,
                ' 795 and 1181.
                Return "Shenzhen 1000 Building Automation Co. Ltd"
            Case 914
                Return "AED Engineering GmbH"
            Case 915
                Return "Güntner GmbH & Co. KG"
            Case 916
                Return "KNXlogic"
            Case 917
                Return "CIM Environmental Group"
            Case 918
                Return "Flow Control"
            Case 919
                Return "Lumen Cache, Inc."
            Case 920
                Return "Ecosystem"
            Case 921
                Return "Potter Electric Signal Company, LLC"
            Case 922
                Return "Tyco Fire & Security S.p.A."
            Case 923
                Return "Watanabe Electric Industry Co., Ltd."
            Case 924
                Return "Causam Energy"
            Case 925
                Return "W-tec AG"
            Case 926
                Return "IMI Hydronic Engineering International SA"
            Case 927
                Return "ARIGO Software"
            Case 928
                Return "MSA Safety"
            Case 929
                Return "Smart Solucoes Ltda - MERCATO"
            Case 930
                Return "PIATRA Engineering"
            Case 931
                Return "ODIN Automation Systems, LLC"
            Case 932
                Return "Belparts NV"
            Case 933
                Return "UAB, SALDA"
            Case 934
                Return "Alre-IT Regeltechnik GmbH"
            Case 935
                Return "Ingenieurbüro H. Lertes GmbH & Co. KG"
            Case 936
                Return "Breathing Buildings"
            Case 937
                Return "eWON SA"
            Case 938
                Return "Cav. Uff. Giacomo Cimberio S.p.A"
            Case 939
                Return "PKE Electronics AG"
            Case 940
                Return "Allen"
            Case 941
                Return "Kastle Systems"
            Case 942
                Return "Logical Electro-Mechanical (EM) Systems, Inc."
            Case 943
                Return "ppKinetics Instruments, LLC"
            Case 944
                Return "Cathexis Technologies"
            Case 945
                Return "Sylop sp. Z o.o. sp.k"
            Case 946
                Return "Brauns Control GmbH"
            Case 947
                Return "OMRON SOCIAL SOLUTIONS CO., LTD."
            Case 948
                Return "Wildeboer Bauteile Gmbh"
            Case 949
                Return "Shanghai Biens Technologies Ltd"
            Case 950
                Return "Beijing HZHY Technology Co., Ltd"
            Case 951
                Return "Building Clouds"
            Case 952
                ' At 79 characters this is one character longer than code 99's result. It is the
                ' value to test against when checking that a name field or display column is wide
                ' enough.
                Return "The University of Sheffield-Department of Electronic and Electrical Engineering"
            Case 953
                Return "Fabtronics Australia Pty Ltd"
            Case 954
                Return "SLAT"
            Case 955
                Return "Software Motor Corporation"
            Case 956
                Return "Armstrong International Inc."
            Case 957
                Return "Steril-Aire, Inc."
            Case 958
                Return "Infinique"
            Case 959
                Return "Arcom"
            Case 960
                Return "Argo Performance, Ltd"
            Case 961
                Return "Dialight"
            Case 962
                Return "Ideal Technical Solutions"
            Case 963
                Return "Neurobat AG"
            Case 964
                Return "Neyer Software Consulting LLC"
            Case 965
                Return "SCADA Technology Development Co., Ltd."
            Case 966
                Return "Demand Logic Limited"
            Case 967
                Return "GWA Group Limited"
            Case 968
                Return "Occitaline"
            Case 969
                Return "NAO Digital Co., Ltd."
            Case 970
                Return "Shenzhen Chanslink Network Technology Co., Ltd."
            Case 971
                Return "Samsung Electronics Co., Ltd."
            Case 972
                Return "Mesa Laboratories, Inc."
            Case 973
                Return "Fischer"
            Case 974
                Return "OpSys Solutions Ltd."
            Case 975
                Return "Advanced Devices Limited"
            Case 976
                Return "Condair"
            Case 977
                Return "INELCOM Ingenieria Electronica Comercial S.A."
            Case 978
                Return "GridPoint, Inc."
            Case 979
                Return "ADF Technologies Sdn Bhd"
            Case 980
                Return "EPM, Inc."
            Case 981
                Return "Lighting Controls Ltd"
            Case 982
                Return "Perix Controls Ltd."
            Case 983
                Return "AERCO International, Inc."
            Case 984
                Return "KONE Inc."
            Case 985
                Return "Ziehl-Abegg SE"
            Case 986
                Return "Robot, S.A."
            Case 987
                Return "Optigo Networks, Inc."
            Case 988
                Return "Openmotics BVBA"
            Case 989
                Return "Metropolitan Industries, Inc."
            Case 990
                Return "Huawei Technologies Co., Ltd."
            Case 991
                Return "OSRAM Sylvania, Inc."
            Case 992
                Return "Vanti"
            Case 993
                Return "Cree Lighting"
            Case 994
                Return "Richmond Heights SDN BHD"
            Case 995
                Return "Payne-Sparkman Lighting Mangement"
            Case 996
                Return "Ashcroft"
            Case 997
                Return "Jet Controls Corp"
            Case 998
                Return "Zumtobel Lighting GmbH"
            Case 999
                Return "Reserved for ASHRAE"
            Case 1000
                Return "Ekon GmbH"
            Case 1001
                Return "Molex"
            Case 1002
                Return "Maco Lighting Pty Ltd."
            Case 1003
                Return "Axecon Corp."
            Case 1004
                Return "Tensor plc"
            Case 1005
                Return "Kaseman Environmental Control Equipment (Shanghai) Limited"
            Case 1006
                Return "AB Axis Industries"
            Case 1007
                Return "Netix Controls"
            Case 1008
                Return "Eldridge Products, Inc."
            Case 1009
                Return "Micronics"
            Case 1010
                Return "Fortecho Solutions Ltd"
            Case 1011
                Return "Sellers Manufacturing Company"
            Case 1012
                Return "Rite-Hite Doors, Inc."
            Case 1013
                Return "Violet Defense LLC"
            Case 1014
                Return "Simna"
            Case 1015
                ' The second part of this hyphenated word starts with a capital E with acute
                ' accent, code point 201. An ordinal sort places that letter after every ASCII
                ' letter, so this name sorts after ASCII-only names with the same first six
                ' characters. Culture-aware sorting places it next to a plain E.
                Return "Multi-Énergie Best Inc."
            Case 1016
                Return "Mega System Technologies, Inc."
            Case 1017
                Return "Rheem"
            Case 1018
                Return "Ing. Punzenberger COPA-DATA GmbH"
            Case 1019
                Return "MEC Electronics GmbH"
            Case 1020
                Return "Taco Comfort Solutions"
            Case 1021
                Return "Alexander Maier GmbH"
            Case 1022
                Return "Ecorithm, Inc."
            Case 1023
                Return "Accurro Ltd"
            Case 1024
                Return "ROMTECK Australia Pty Ltd"
            Case 1025
                Return "Splash Monitoring Limited"
            Case 1026
                Return "Light Application"
            Case 1027
                Return "Logical Building Automation"
            Case 1028
                Return "Exilight Oy"
            Case 1029
                Return "Hager Electro SAS"
            Case 1030
                Return "KLIF Co., LTD"
            Case 1031
                Return "HygroMatik"
            Case 1032
                Return "Daniel Mousseau Programmation & Electronique"
            Case 1033
                Return "Aerionics Inc."
            Case 1034
                Return "M2S Electronique Ltee"
            Case 1035
                Return "Automation Components, Inc."
            Case 1036
                Return "Niobrara Research & Development Corporation"
            Case 1037
                Return "Netcom Sicherheitstechnik GmbH"
            Case 1038
                Return "Lumel S.A."
            Case 1039
                Return "Great Plains Industries, Inc."
            Case 1040
                Return "Domotica Labs S.R.L"
            Case 1041
                Return "Energy Cloud, Inc."
            Case 1042
                Return "Vomatec"
            Case 1043
                Return "Demma Companies"
            Case 1044
                Return "Valsena"
            Case 1045
                Return "Comsys Bärtsch AG"
            Case 1046
                Return "bGrid"
            Case 1047
                Return "MDJ Software Pty Ltd"
            Case 1048
                Return "Dimonoff, Inc."
            Case 1049
                Return "Edomo Systems, GmbH"
            Case 1050
                Return "Effektiv, LLC"
            Case 1051
                Return "SteamOVap"
            Case 1052
                Return "grandcentrix GmbH"
            Case 1053
                Return "Weintek Labs, Inc."
            Case 1054
                Return "Intefox GmbH"
            Case 1055
                Return "Radius22 Automation Company"
            Case 1056
                Return "Ringdale, Inc."
            Case 1057
                Return "Iwaki America"
            Case 1058
                Return "Bractlet"
            Case 1059
                Return "STULZ Air Technology Systems, Inc."
            Case 1060
                Return "Climate Ready Engineering Pty Ltd"
            Case 1061
                Return "Genea Energy Partners"
            Case 1062
                Return "IoTall Chile"
            Case 1063
                Return "IKS Co., Ltd."
            Case 1064
                Return "Yodiwo AB"
            Case 1065
                Return "TITAN electronic GmbH"
            Case 1066
                Return "IDEC Corporation"
            Case 1067
                Return "SIFRI SL"
            Case 1068
                Return "Thermal Gas Systems Inc."
            Case 1069
                Return "Building Automation Products, Inc."
            Case 1070
                Return "Asset Mapping"
            Case 1071
                Return "Smarteh Company"
            Case 1072
                Return "Datapod Australia Pty Ltd."
            Case 1073
                Return "Buildings Alive Pty Ltd"
            Case 1074
                Return "Digital Elektronik"
            Case 1075
                Return "Talent Automação e Tecnologia Ltda"
            Case 1076
                Return "Norposh Limited"
            Case 1077
                Return "Merkur Funksysteme AG"
            Case 1078
                Return "Faster CZ spol. S.r.o"
            Case 1079
                Return "Eco-Adapt"
            Case 1080
                Return "Energocentrum Plus, s.r.o"
            Case 1081
                Return "amBX UK Ltd"
            Case 1082
                Return "Western Reserve Controls, Inc."
            Case 1083
                Return "LayerZero Power Systems, Inc."
            Case 1084
                ' This result contains r with caron, which is outside Latin-1 and outside Windows
                ' code page 1252. A source encoding or output encoding that keeps the umlauts and
                ' accents elsewhere in the table can still lose this one character. UTF-8 keeps
                ' it.
                Return "CIC Jan Hřebec s.r.o."
            Case 1085
                Return "Sigrov BV"
            Case 1086
                Return "ISYS-Intelligent Systems"
            Case 1087
                Return "Gas Detection (Australia) Pty Ltd"
            Case 1088
                Return "Kinco Automation (Shanghai) Ltd."
            Case 1089
                Return "Lars Energy, LLC"
            Case 1090
                Return "Flamefast (UK) Ltd."
            Case 1091
                Return "Royal Service Air Conditioning"
            Case 1092
                Return "Ampio Sp. Z o.o."
            Case 1093
                Return "Inovonics Wireless Corporation"
            Case 1094
                Return "Nvent Thermal Management"
            Case 1095
                Return "Sinowell Control System Ltd"
            Case 1096
                Return "Moxa Inc."
            Case 1097
                Return "Matrix iControl SDN BHD"
            Case 1098
                Return "PurpleSwift"
            Case 1099
                Return "OTIM Technologies"
            Case 1100
                Return "FlowMate Limited"
            Case 1101
                Return "Degree Controls, Inc."
            Case 1102
                Return "Fei Xing (Shanghai) Software Technologies Co., Ltd."
            Case 1103
                Return "Berg GmbH"
            Case 1104
                Return "ARENZ.IT"
            Case 1105
                Return "Edelstrom Electronic Devices & Designing LLC"
            Case 1106
                Return "Drive Connect, LLC"
            Case 1107
                Return "DevelopNow"
            Case 1108
                Return "Poort"
            Case 1109
                Return "VMEIL Information (Shanghai) Ltd"
            Case 1110
                Return "Rayleigh Instruments"
            ' This is the last member of the reserved-code group that shares one returned string.
            ' Searching for that text finds seven cases, not one.
            Case 1111
                Return "Reserved for ASHRAE"
            Case 1112
                Return "CODESYS Development"
            Case 1113
                Return "Smartware Technologies Group, LLC"
            Case 1114
                Return "Polar Bear Solutions"
            Case 1115
                Return "Codra"
            Case 1116
                Return "Pharos Architectural Controls Ltd"
            Case 1117
                Return "EngiNear Ltd."
            Case 1118
                Return "Ad Hoc Electronics"
            Case 1119
                Return "Unified Microsystems"
            Case 1120
                Return "Industrieelektronik Brandenburg GmbH"
            Case 1121
                Return "Hartmann GmbH"
            Case 1122
                Return "Piscada"
            Case 1123
                Return "KMB systems, s.r.o."
            Case 1124
                Return "PowerTech Engineering AS"
            Case 1125
                Return "Telefonbau Arthur Schwabe GmbH & Co. KG"
            Case 1126
                Return "Wuxi Fistwelove Technology Co., Ltd."
            Case 1127
                Return "Prysm"
            Case 1128
                Return "STEINEL GmbH"
            Case 1129
                Return "Georg Fischer JRG AG"
            Case 1130
                Return "Make Develop SL"
            Case 1131
                Return "Monnit Corporation"
            Case 1132
                Return "Mirror Life Corporation"
            Case 1133
                Return "Secure Meters Limited"
            Case 1134
                Return "PECO"
            Case 1135
                ' This result starts with a period, code 46, which is below the digits 48 to 57
                ' and all letters. An ordinal sort of vendor names therefore puts this entry
                ' first, ahead of the digit-led results for codes 795 and 1181.
                Return ".CCTECH, Inc."
            Case 1136
                Return "LightFi Limited"
            Case 1137
                Return "Nice Spa"
            Case 1138
                Return "Fiber SenSys, Inc."
            Case 1139
                Return "B&D Buchta und Degeorgi"
            Case 1140
                Return "Ventacity Systems, Inc."
            Case 1141
                ' The hyphenated first word begins with the same text as codes 90, 302, 450 and
                ' 549, so StartsWith on that word matches five codes. The part after the hyphen
                ' also contains code 5's first two words, so Contains on those two words matches
                ' both codes 5 and 1141.
                Return "Hitachi-Johnson Controls Air Conditioning, Inc."
            Case 1142
                Return "Sage Metering, Inc."
            Case 1143
                Return "Andel Limited"
            Case 1144
                Return "ECOSmart Technologies"
            Case 1145
                Return "S.E.T."
            Case 1146
                Return "Protec Fire Detection Spain SL"
            Case 1147
                Return "AGRAMER UG"
            Case 1148
                Return "Anylink Electronic GmbH"
            Case 1149
                Return "Schindler, Ltd"
            Case 1150
                Return "Jibreel Abdeen Est."
            Case 1151
                Return "Fluidyne Control Systems Pvt. Ltd"
            Case 1152
                Return "Prism Systems, Inc."
            Case 1153
                Return "Enertiv"
            Case 1154
                Return "Mirasoft GmbH & Co. KG"
            Case 1155
                Return "DUALTECH IT"
            Case 1156
                Return "Countlogic, LLC"
            Case 1157
                ' This one-word result is the start of code 1234's result. StartsWith on it
                ' matches both codes, and only an exact comparison keeps them apart.
                Return "Kohler"
            Case 1158
                Return "Chen Sen Controls Co., Ltd."
            Case 1159
                Return "Greenheck"
            Case 1160
                Return "Intwine Connect, LLC"
            Case 1161
                Return "Karlborgs Elkontroll"
            Case 1162
                Return "Datakom"
            Case 1163
                Return "Hoga Control AS"
            Case 1164
                Return "Cool Automation"
            Case 1165
                Return "Inter Search Co., Ltd"
            Case 1166
                Return "DABBEL-Automation Intelligence GmbH"
            Case 1167
                Return "Gadgeon Engineering Smartness"
            Case 1168
                Return "Coster Group S.r.l."
            Case 1169
                Return "Walter Müller AG"
            Case 1170
                Return "Fluke"
            Case 1171
                Return "Quintex Systems Ltd"
            Case 1172
                Return "Senfficient SDN BHD"
            Case 1173
                Return "Nube iO Operations Pty Ltd"
            Case 1174
                Return "DAS Integrator Pte Ltd"
            Case 1175
                Return "CREVIS Co., Ltd"
            Case 1176
                Return "iSquared software inc."
            Case 1177
                Return "KTG GmbH"
            Case 1178
                Return "POK Group Oy"
            Case 1179
                Return "Adiscom"
            Case 1180
                Return "Incusense"
            Case 1181
                ' This three-character result starts with two digits and ends with a letter. It is
                ' not equal to "1181", so the VendorID.ToString() comparison still counts it as a
                ' listed name. A test based only on a leading digit wrongly sends it to the
                ' fallback group.
                Return "75F"
            Case 1182
                Return "Anord Mardix, Inc."
            Case 1183
                Return "HOSCH Gebäudeautomation Neue Produkte GmbH"
            Case 1184
                Return "Bosch.IO GmbH"
            Case 1185
                Return "Royal Boon Edam International B.V."
            Case 1186
                Return "Clack Corporation"
            Case 1187
                Return "Unitex Controls LLC"
            Case 1188
                Return "KTC Göteborg AB"
            Case 1189
                Return "Interzon AB"
            Case 1190
                Return "ISDE ING SL"
            Case 1191
                Return "ABM automation building messaging GmbH"
            Case 1192
                Return "Kentec Electronics Ltd"
            Case 1193
                Return "Emerson Commercial and Residential Solutions"
            Case 1194
                Return "Powerside"
            Case 1195
                Return "SMC Group"
            Case 1196
                Return "EOS Weather Instruments"
            Case 1197
                Return "Zonex Systems"
            Case 1198
                Return "Generex Systems Computervertriebsgesellschaft mbH"
            Case 1199
                Return "Energy Wall LLC"
            Case 1200
                Return "Thermofin"
            Case 1201
                Return "SDATAWAY SA"
            Case 1202
                Return "Biddle Air Systems Limited"
            Case 1203
                Return "Kessler Ellis Products"
            Case 1204
                Return "Thermoscreens"
            Case 1205
                Return "Modio"
            Case 1206
                Return "Newron Solutions"
            Case 1207
                Return "Unitronics"
            Case 1208
                Return "TRILUX GmbH & Co. KG"
            Case 1209
                Return "Kollmorgen Steuerungstechnik GmbH"
            Case 1210
                Return "Bosch Rexroth AG"
            Case 1211
                Return "Alarko Carrier"
            Case 1212
                Return "Verdigris Technologies"
            Case 1213
                Return "Shanghai SIIC-Longchuang Smartech So., Ltd."
            Case 1214
                Return "Quinda Co."
            Case 1215
                Return "GRUNER AG"
            Case 1216
                Return "BACMOVE"
            Case 1217
                Return "PSIDAC AB"
            Case 1218
                Return "ISICON-Control Automation"
            Case 1219
                Return "Big Ass Fans"
            Case 1220
                Return "din - Dietmar Nocker Facility Management GmbH"
            Case 1221
                Return "Teldio"
            Case 1222
                Return "MIKROKLIMA s.r.o."
            Case 1223
                Return "Density"
            Case 1224
                Return "ICONAG-Leittechnik GmbH"
            Case 1225
                Return "Awair"
            Case 1226
                Return "T&D Engineering, Ltd"
            Case 1227
                Return "Sistemas Digitales"
            Case 1228
                Return "Loxone Electronics GmbH"
            Case 1229
                Return "ActronAir"
            Case 1230
                Return "Inductive Automation"
            Case 1231
                Return "Thor Engineering GmbH"
            Case 1232
                Return "Berner International, LLC"
            Case 1233
                Return "Potsdam Sensors LLC"
            Case 1234
                Return "Kohler Mira Ltd"
            Case 1235
                Return "Tecomon GmbH"
            Case 1236
                Return "Two Dimensional Instruments, LLC"
            Case 1237
                Return "LEFA Technologies Pte. Ltd."
            Case 1238
                ' Code 363's whole result is the ending of this string, so EndsWith or Contains on
                ' code 363's text matches both codes. This result's first word is in capitals,
                ' while code 191's is in mixed case. An ordinal Contains on code 191's spelling
                ' therefore misses this entry, and an ignore-case search finds it.
                Return "EATON CEAG Notlichtsysteme GmbH"
            Case 1239
                Return "Commbox Tecnologia"
            Case 1240
                Return "IPVideo Corporation"
            Case 1241
                Return "Bender GmbH & Co. KG"
            Case 1242
                Return "Rhymebus Corporation"
            Case 1243
                Return "Axon Systems Ltd"
            Case 1244
                Return "Engineered Air"
            Case 1245
                Return "Elipse Software Ltda"
            Case 1246
                Return "Simatix Building Technologies Pvt. Ltd."
            Case 1247
                Return "W.A. Benjamin Electric Co."
            Case 1248
                ' This result and code 329's share the first word and the space after it, and then
                ' diverge. StartsWith on those five characters matches both codes. This one also
                ' carries a parenthesized place name and a suffix without a comma.
                Return "TROX Air Conditioning Components (Suzhou) Co. Ltd."
            Case 1249
                Return "SC Medical Pty Ltd."
            Case 1250
                Return "Elcanic A/S"
            Case 1251
                Return "Obeo AS"
            Case 1252
                Return "Tapa, Inc."
            Case 1253
                Return "ASE Smart Energy, Inc."
            Case 1254
                Return "Performance Services, Inc."
            Case 1255
                Return "Veridify Security"
            Case 1256
                Return "CD Innovation LTD"
            Case 1257
                Return "Ben Peoples Industries, LLC"
            Case 1258
                Return "UNICOMM Sp. z o.o"
            Case 1259
                Return "Thing Technologies GmbH"
            Case 1260
                Return "Beijing HaiLin Energy Saving Technology, Inc."
            Case 1261
                Return "Digital Realty"
            Case 1262
                Return "Agrowtek Inc."
            Case 1263
                Return "DSP Innovation BV"
            Case 1264
                Return "STV Electronic GmbH"
            Case 1265
                Return "Elmeasure India Pvt Ltd."
            Case 1266
                Return "Pineshore Energy LLC"
            Case 1267
                Return "Brasch Environmental Technologies, LLC"
            Case 1268
                Return "Lion Controls Co., LTD"
            Case 1269
                Return "Sinux"
            Case 1270
                Return "Avnet Inc."
            Case 1271
                Return "Somfy Activites SA"
            Case 1272
                Return "Amico"
            Case 1273
                Return "SageGlass"
            Case 1274
                Return "AuVerte"
            Case 1275
                Return "Agile Connects Pvt. Ltd."
            Case 1276
                Return "Locimation Pty Ltd"
            Case 1277
                Return "Envio Systems GmbH"
            Case 1278
                Return "Voytech Systems Limited"
            Case 1279
                Return "Davidsmeyer und Paul GmbH"
            Case 1280
                Return "Lusher Engineering Services"
            Case 1281
                Return "CHNT Nanjing Techsel Intelligent Company LTD"
            Case 1282
                Return "Threetronics Pty Ltd"
            Case 1283
                Return "SkyFoundry, LLC"
            Case 1284
                Return "HanilProTech"
            Case 1285
                Return "Sensorscall"
            Case 1286
                Return "Shanghai Jingpu Information Technology, Co., Ltd."
            Case 1287
                Return "Lichtmanufaktur Berlin GmbH"
            Case 1288
                Return "Eco Parking Technologies"
            ' Code 1289 is the highest listed value, so every code above it goes to Case Else. A
            ' new code should be added as its own Case above Case Else. Putting it below Case Else
            ' would make it unreachable, and repeating an existing value would never be reached
            ' because the earlier match wins.
            Case 1289
                Return "Envision Digital International Pte Ltd"
            ' The fallback is the code in plain decimal digits with no prefix, so callers cannot
            ' tell it apart from a name by format alone. For example, 4000 returns "4000". This
            ' branch never returns Nothing or an empty string, so callers always get text to
            ' display.
            Case Else
                ' UInteger.ToString uses the general format, which has no group separators, so the
                ' fallback is only digits. The longest possible fallback is ten characters, from
                ' the maximum value 4294967295, and the shortest unlisted value, 1290, gives four.
                Return Me.VendorID.ToString
        End Select
    End Function

End Class
