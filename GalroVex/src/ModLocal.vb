' Maps numeric string IDs to English text, then translates that text through a table loaded from a
' data file beside the application. LocGetStr turns an ELocGuruStringID value into a fixed English
' literal and passes it to GetLocalString. GetLocalString binary-searches asLocValue on field 0
' and returns the column for the chosen language. LoadLocalString has to run first: it fills
' asLang from the first line and fills asLocValue with colon-split rows sorted by LComparer.
' GetEnglishString runs the mapping backwards, through the same table or through database tables.
' Option Compare Text makes = and Select Case string tests in this module ignore case.
Option Compare Text

Module ModLocal

  ''' <summary>
  ''' Integer copies of the ELocGuruStringID values, with the same names and numbers, for places
  ''' that need a plain Integer rather than the enum. Visual Basic names ignore case, so spellings
  ''' such as Hardcode8_str here match the enum members whatever their casing. LoadLocalString
  ''' compares characters against two of these, Feature6_str (10) and Feature9_str (13), so changing
  ''' either value changes how the data file is split into records.
  ''' </summary>
  Public Const AppTitle_str As Integer = 1
  Public Const AreYouSure_str As Integer = 2
  Public Const ExportStrings_str As Integer = 3
  Public Const Feature0_str As Integer = 4
  Public Const Feature1_str As Integer = 5
  Public Const Feature2_str As Integer = 6
  Public Const Feature3_str As Integer = 7
  Public Const Feature4_str As Integer = 8
  Public Const Feature5_str As Integer = 9
  Public Const Feature6_str As Integer = 10
  Public Const Feature7_str As Integer = 11
  Public Const Feature8_str As Integer = 12
  Public Const Feature9_str As Integer = 13
  Public Const Feature10_str As Integer = 14
  Public Const Feature11_str As Integer = 15
  Public Const Feature12_str As Integer = 16
  Public Const Feature13_str As Integer = 17
  Public Const Feature14_str As Integer = 18
  Public Const Feature15_str As Integer = 19
  Public Const Feature16_str As Integer = 20
  Public Const Feature17_str As Integer = 21
  Public Const Feature18_str As Integer = 22
  Public Const Feature19_str As Integer = 23
  Public Const Feature20_str As Integer = 24
  Public Const Feature21_str As Integer = 25
  Public Const Feature22_str As Integer = 26
  Public Const Feature23_str As Integer = 27
  Public Const Feature24_str As Integer = 28
  Public Const Feature25_str As Integer = 29
  Public Const Feature26_str As Integer = 30
  ''' <summary>
  ''' HardCode1_str starts at 36, one past Feature31_str, so the Feature block covers 4 to 35 and
  ''' the two blocks never share a value.
  ''' </summary>
  Public Const Feature27_str As Integer = 31
  Public Const Feature28_str As Integer = 32
  Public Const Feature29_str As Integer = 33
  Public Const Feature30_str As Integer = 34
  Public Const Feature31_str As Integer = 35
  ''' <summary>
  ''' The HardCode block runs from 36 to 221 with no gap in value, even where the name numbering
  ''' skips, so a name's number does not give its value by one fixed offset.
  ''' </summary>
  Public Const HardCode1_str As Integer = 36
  Public Const HardCode2_str As Integer = 37
  Public Const HardCode3_str As Integer = 38
  Public Const HardCode4_str As Integer = 39
  Public Const HardCode5_str As Integer = 40
  Public Const HardCode6_str As Integer = 41
  Public Const HardCode7_str As Integer = 42
  Public Const Hardcode8_str As Integer = 43
  Public Const Hardcode9_str As Integer = 44
  Public Const HardCode10_str As Integer = 45
  Public Const HardCode11_str As Integer = 46
  Public Const HardCode12_str As Integer = 47
  Public Const Hardcode13_str As Integer = 48
  Public Const HardCode14_str As Integer = 49
  Public Const HardCode15_str As Integer = 50
  Public Const HardCode16_str As Integer = 51
  Public Const HardCode17_str As Integer = 52
  Public Const HardCode18_str As Integer = 53
  Public Const HardCode19_str As Integer = 54
  Public Const HardCode20_str As Integer = 55
  Public Const HardCode21_str As Integer = 56
  Public Const HardCode22_str As Integer = 57
  Public Const HardCode23_str As Integer = 58
  Public Const HardCode24_str As Integer = 59
  Public Const HardCode25_str As Integer = 60
  Public Const Hardcode26_str As Integer = 61
  Public Const Hardcode27_str As Integer = 62
  Public Const HardCode28_str As Integer = 63
  Public Const HardCode29_str As Integer = 64
  Public Const HardCode30_str As Integer = 65
  Public Const HardCode31_str As Integer = 66
  Public Const HardCode32_str As Integer = 67
  Public Const HardCode33_str As Integer = 68
  Public Const HardCode34_str As Integer = 69
  Public Const HardCode35_str As Integer = 70
  Public Const HardCode36_str As Integer = 71
  Public Const HardCode37_str As Integer = 72
  Public Const HardCode38_str As Integer = 73
  Public Const HardCode39_str As Integer = 74
  Public Const HardCode40_str As Integer = 75
  Public Const HardCode41_str As Integer = 76
  Public Const HardCode42_str As Integer = 77
  Public Const HardCode43_str As Integer = 78
  Public Const HardCode44_str As Integer = 79
  Public Const HardCode45_str As Integer = 80
  Public Const HardCode46_str As Integer = 81
  Public Const HardCode47_str As Integer = 82
  Public Const HardCode48_str As Integer = 83
  Public Const HardCode49_str As Integer = 84
  Public Const HardCode50_str As Integer = 85
  Public Const HardCode51_str As Integer = 86
  Public Const HardCode52_str As Integer = 87
  Public Const HardCode53_str As Integer = 88
  Public Const HardCode54_str As Integer = 89
  Public Const HardCode55_str As Integer = 90
  Public Const HardCode56_str As Integer = 91
  Public Const HardCode57_str As Integer = 92
  Public Const HardCode58_str As Integer = 93
  Public Const HardCode59_str As Integer = 94
  Public Const HardCode60_str As Integer = 95
  Public Const HardCode61_str As Integer = 96
  Public Const HardCode62_str As Integer = 97
  Public Const HardCode63_str As Integer = 98
  Public Const HardCode64_str As Integer = 99
  Public Const HardCode65_str As Integer = 100
  Public Const HardCode66_str As Integer = 101
  Public Const HardCode67_str As Integer = 102
  Public Const HardCode68_str As Integer = 103
  Public Const HardCode69_str As Integer = 104
  Public Const HardCode70_str As Integer = 105
  Public Const HardCode71_str As Integer = 106
  Public Const HardCode72_str As Integer = 107
  Public Const HardCode73_str As Integer = 108
  Public Const HardCode74_str As Integer = 109
  Public Const HardCode75_str As Integer = 110
  Public Const HardCode76_str As Integer = 111
  Public Const HardCode77_str As Integer = 112
  Public Const HardCode78_str As Integer = 113
  Public Const HardCode79_str As Integer = 114
  Public Const HardCode80_str As Integer = 115
  Public Const HardCode81_str As Integer = 116
  Public Const HardCode82_str As Integer = 117
  Public Const HardCode83_str As Integer = 118
  Public Const HardCode84_str As Integer = 119
  Public Const HardCode85_str As Integer = 120
  Public Const HardCode86_str As Integer = 121
  Public Const HardCode87_str As Integer = 122
  Public Const HardCode88_str As Integer = 123
  Public Const HardCode89_str As Integer = 124
  Public Const HardCode90_str As Integer = 125
  Public Const HardCode91_str As Integer = 126
  Public Const HardCode92_str As Integer = 127
  Public Const HardCode93_str As Integer = 128
  Public Const HardCode94_str As Integer = 129
  Public Const HardCode95_str As Integer = 130
  Public Const HardCode96_str As Integer = 131
  Public Const HardCode97_str As Integer = 132
  Public Const HardCode98_str As Integer = 133
  Public Const HardCode99_str As Integer = 134
  Public Const HardCode100_str As Integer = 135
  Public Const HardCode101_str As Integer = 136
  Public Const HardCode102_str As Integer = 137
  Public Const HardCode103_str As Integer = 138
  Public Const HardCode104_str As Integer = 139
  Public Const HardCode105_str As Integer = 140
  Public Const HardCode106_str As Integer = 141
  Public Const HardCode107_str As Integer = 142
  Public Const HardCode108_str As Integer = 143
  Public Const HardCode109_str As Integer = 144
  Public Const HardCode110_str As Integer = 145
  Public Const HardCode111_str As Integer = 146
  Public Const HardCode112_str As Integer = 147
  Public Const HardCode113_str As Integer = 148
  Public Const HardCode114_str As Integer = 149
  Public Const HardCode115_str As Integer = 150
  Public Const HardCode116_str As Integer = 151
  Public Const HardCode117_str As Integer = 152
  Public Const HardCode118_str As Integer = 153
  Public Const HardCode119_str As Integer = 154
  Public Const HardCode120_str As Integer = 155
  Public Const HardCode121_str As Integer = 156
  Public Const HardCode122_str As Integer = 157
  Public Const HardCode123_str As Integer = 158
  ''' <summary>
  ''' Name numbering skips 124 here while the values keep counting: HardCode123_str is 158 and
  ''' HardCode125_str is 159, not 160.
  ''' </summary>
  Public Const HardCode125_str As Integer = 159
  Public Const HardCode126_str As Integer = 160
  Public Const HardCode127_str As Integer = 161
  Public Const HardCode128_str As Integer = 162
  Public Const HardCode129_str As Integer = 163
  Public Const HardCode130_str As Integer = 164
  Public Const HardCode131_str As Integer = 165
  Public Const HardCode132_str As Integer = 166
  Public Const HardCode133_str As Integer = 167
  Public Const HardCode134_str As Integer = 168
  Public Const HardCode135_str As Integer = 169
  Public Const HardCode136_str As Integer = 170
  Public Const HardCode137_str As Integer = 171
  Public Const HardCode138_str As Integer = 172
  Public Const HardCode139_str As Integer = 173
  Public Const HardCode140_str As Integer = 174
  Public Const HardCode141_str As Integer = 175
  Public Const HardCode142_str As Integer = 176
  Public Const HardCode143_str As Integer = 177
  Public Const HardCode144_str As Integer = 178
  Public Const HardCode145_str As Integer = 179
  Public Const HardCode146_str As Integer = 180
  Public Const HardCode147_str As Integer = 181
  Public Const HardCode148_str As Integer = 182
  Public Const HardCode149_str As Integer = 183
  Public Const HardCode150_str As Integer = 184
  Public Const HardCode151_str As Integer = 185
  Public Const HardCode152_str As Integer = 186
  Public Const HardCode153_str As Integer = 187
  Public Const HardCode154_str As Integer = 188
  Public Const HardCode155_str As Integer = 189
  Public Const HardCode156_str As Integer = 190
  Public Const HardCode157_str As Integer = 191
  Public Const HardCode158_str As Integer = 192
  Public Const HardCode159_str As Integer = 193
  Public Const HardCode160_str As Integer = 194
  Public Const HardCode161_str As Integer = 195
  Public Const HardCode162_str As Integer = 196
  Public Const HardCode163_str As Integer = 197
  Public Const HardCode164_str As Integer = 198
  Public Const HardCode165_str As Integer = 199
  Public Const HardCode166_str As Integer = 200
  Public Const HardCode167_str As Integer = 201
  Public Const HardCode168_str As Integer = 202
  Public Const HardCode169_str As Integer = 203
  Public Const HardCode170_str As Integer = 204
  Public Const HardCode171_str As Integer = 205
  Public Const HardCode172_str As Integer = 206
  Public Const HardCode173_str As Integer = 207
  Public Const HardCode174_str As Integer = 208
  Public Const HardCode175_str As Integer = 209
  Public Const HardCode176_str As Integer = 210
  Public Const HardCode177_str As Integer = 211
  Public Const HardCode178_str As Integer = 212
  Public Const HardCode179_str As Integer = 213
  Public Const HardCode180_str As Integer = 214
  Public Const HardCode181_str As Integer = 215
  Public Const HardCode182_str As Integer = 216
  Public Const HardCode183_str As Integer = 217
  ''' <summary>
  ''' The name 184 is skipped the same way: HardCode183_str is 217 and HardCode185_str is 218.
  ''' </summary>
  Public Const HardCode185_str As Integer = 218
  Public Const HardCode186_str As Integer = 219
  Public Const HardCode187_str As Integer = 220
  Public Const HardCode188_str As Integer = 221
  ''' <summary>
  ''' The remaining constants follow in alphabetical name order and continue without gaps up to 234.
  ''' </summary>
  Public Const LocGuru_str As Integer = 222
  Public Const LongString1_str As Integer = 223
  Public Const LongString2_str As Integer = 224
  Public Const NamesMustBeUnique0_str As Integer = 225
  Public Const NamesMustBeUnique1_str As Integer = 226
  Public Const NamesMustBeUnique_str As Integer = 227
  Public Const OpenLangDB_str As Integer = 228
  Public Const PleaseSeeCode_str As Integer = 229
  Public Const String1_str As Integer = 230
  Public Const String2_str As Integer = 231
  Public Const Version_str As Integer = 232
  ''' <summary>
  ''' Matches the enum member of the same name and marks the end of the translated range;
  ''' NotInLanguageDatabase_str comes after it in value.
  ''' </summary>
  Public Const eLastTranslatedString As Integer = 233
  ''' <summary>
  ''' Sits past eLastTranslatedString, in the same place as the enum member of the same name.
  ''' </summary>
  Public Const NotInLanguageDatabase_str As Integer = 234

  ''' <summary>
  ''' Callers pass these values to LocGetStr, and each value it handles selects one English literal
  ''' there. Values must stay unique, because Select Case runs only the first Case that matches.
  ''' LocGuru_32 (235) exists only in this enum and has no Integer constant above.
  ''' eFirstStringElement (0) has no Case in LocGetStr, so passing it yields an empty string.
  ''' </summary>
  Public Enum ELocGuruStringID
    eFirstStringElement = 0
    AppTitle_str = 1
    AreYouSure_str = 2
    ExportStrings_str = 3
    Feature0_str = 4
    Feature1_str = 5
    Feature2_str = 6
    Feature3_str = 7
    Feature4_str = 8
    Feature5_str = 9
    Feature6_str = 10
    Feature7_str = 11
    Feature8_str = 12
    Feature9_str = 13
    Feature10_str = 14
    Feature11_str = 15
    Feature12_str = 16
    Feature13_str = 17
    Feature14_str = 18
    Feature15_str = 19
    Feature16_str = 20
    Feature17_str = 21
    Feature18_str = 22
    Feature19_str = 23
    Feature20_str = 24
    Feature21_str = 25
    Feature22_str = 26
    Feature23_str = 27
    Feature24_str = 28
    Feature25_str = 29
    Feature26_str = 30
    Feature27_str = 31
    Feature28_str = 32
    Feature29_str = 33
    Feature30_str = 34
    Feature31_str = 35
    HardCode1_str = 36
    HardCode2_str = 37
    HardCode3_str = 38
    HardCode4_str = 39
    HardCode5_str = 40
    HardCode6_str = 41
    HardCode7_str = 42
    Hardcode8_str = 43
    Hardcode9_str = 44
    HardCode10_str = 45
    HardCode11_str = 46
    HardCode12_str = 47
    Hardcode13_str = 48
    HardCode14_str = 49
    HardCode15_str = 50
    HardCode16_str = 51
    HardCode17_str = 52
    HardCode18_str = 53
    HardCode19_str = 54
    HardCode20_str = 55
    HardCode21_str = 56
    HardCode22_str = 57
    HardCode23_str = 58
    HardCode24_str = 59
    HardCode25_str = 60
    Hardcode26_str = 61
    Hardcode27_str = 62
    HardCode28_str = 63
    HardCode29_str = 64
    HardCode30_str = 65
    HardCode31_str = 66
    HardCode32_str = 67
    HardCode33_str = 68
    HardCode34_str = 69
    HardCode35_str = 70
    HardCode36_str = 71
    HardCode37_str = 72
    HardCode38_str = 73
    HardCode39_str = 74
    HardCode40_str = 75
    HardCode41_str = 76
    HardCode42_str = 77
    HardCode43_str = 78
    HardCode44_str = 79
    HardCode45_str = 80
    HardCode46_str = 81
    HardCode47_str = 82
    HardCode48_str = 83
    HardCode49_str = 84
    HardCode50_str = 85
    HardCode51_str = 86
    HardCode52_str = 87
    HardCode53_str = 88
    HardCode54_str = 89
    HardCode55_str = 90
    HardCode56_str = 91
    HardCode57_str = 92
    HardCode58_str = 93
    HardCode59_str = 94
    HardCode60_str = 95
    HardCode61_str = 96
    Hardcode62_str = 97
    Hardcode63_str = 98
    Hardcode64_str = 99
    Hardcode65_str = 100
    Hardcode66_str = 101
    Hardcode67_str = 102
    Hardcode68_str = 103
    Hardcode69_str = 104
    Hardcode70_str = 105
    Hardcode71_str = 106
    Hardcode72_str = 107
    Hardcode73_str = 108
    Hardcode74_str = 109
    Hardcode75_str = 110
    Hardcode76_str = 111
    Hardcode77_str = 112
    Hardcode78_str = 113
    Hardcode79_str = 114
    Hardcode80_str = 115
    Hardcode81_str = 116
    Hardcode82_str = 117
    Hardcode83_str = 118
    Hardcode84_str = 119
    Hardcode85_str = 120
    Hardcode86_str = 121
    Hardcode87_str = 122
    Hardcode88_str = 123
    Hardcode89_str = 124
    Hardcode90_str = 125
    Hardcode91_str = 126
    Hardcode92_str = 127
    Hardcode93_str = 128
    Hardcode94_str = 129
    Hardcode95_str = 130
    Hardcode96_str = 131
    Hardcode97_str = 132
    Hardcode98_str = 133
    Hardcode99_str = 134
    Hardcode100_str = 135
    Hardcode101_str = 136
    Hardcode102_str = 137
    Hardcode103_str = 138
    Hardcode104_str = 139
    Hardcode105_str = 140
    Hardcode106_str = 141
    Hardcode107_str = 142
    Hardcode108_str = 143
    Hardcode109_str = 144
    Hardcode110_str = 145
    Hardcode111_str = 146
    Hardcode112_str = 147
    Hardcode113_str = 148
    Hardcode114_str = 149
    Hardcode115_str = 150
    Hardcode116_str = 151
    Hardcode117_str = 152
    Hardcode118_str = 153
    Hardcode119_str = 154
    Hardcode120_str = 155
    Hardcode121_str = 156
    Hardcode122_str = 157
    Hardcode123_str = 158
    Hardcode125_str = 159
    Hardcode126_str = 160
    Hardcode127_str = 161
    Hardcode128_str = 162
    Hardcode129_str = 163
    Hardcode130_str = 164
    Hardcode131_str = 165
    Hardcode132_str = 166
    Hardcode133_str = 167
    Hardcode134_str = 168
    Hardcode135_str = 169
    Hardcode136_str = 170
    Hardcode137_str = 171
    Hardcode138_str = 172
    Hardcode139_str = 173
    Hardcode140_str = 174
    Hardcode141_str = 175
    Hardcode142_str = 176
    Hardcode143_str = 177
    Hardcode144_str = 178
    Hardcode145_str = 179
    Hardcode146_str = 180
    Hardcode147_str = 181
    Hardcode148_str = 182
    Hardcode149_str = 183
    Hardcode150_str = 184
    Hardcode151_str = 185
    Hardcode152_str = 186
    Hardcode153_str = 187
    Hardcode154_str = 188
    Hardcode155_str = 189
    Hardcode156_str = 190
    Hardcode157_str = 191
    Hardcode158_str = 192
    Hardcode159_str = 193
    Hardcode160_str = 194
    Hardcode161_str = 195
    Hardcode162_str = 196
    Hardcode163_str = 197
    Hardcode164_str = 198
    Hardcode165_str = 199
    Hardcode166_str = 200
    Hardcode167_str = 201
    Hardcode168_str = 202
    Hardcode169_str = 203
    Hardcode170_str = 204
    Hardcode171_str = 205
    Hardcode172_str = 206
    Hardcode173_str = 207
    Hardcode174_str = 208
    Hardcode175_str = 209
    Hardcode176_str = 210
    Hardcode177_str = 211
    Hardcode178_str = 212
    hardcode179_str = 213
    Hardcode180_str = 214
    Hardcode181_str = 215
    Hardcode182_str = 216
    Hardcode183_str = 217
    Hardcode185_str = 218
    Hardcode186_str = 219
    Hardcode187_str = 220
    Hardcode188_str = 221

    LocGuru_str = 222

    LongString1_str = 223
    LongString2_str = 224
    NamesMustBeUnique0_str = 225
    NamesMustBeUnique1_str = 226
    NamesMustBeUnique_str = 227
    OpenLangDB_str = 228
    PleaseSeeCode_str = 229
    String1_str = 230
    String2_str = 231
    Version_str = 232

    ''' <summary>
    ''' The members from here down lie past the translated range. eLastTranslatedString itself still
    ''' has a Case in LocGetStr, which returns the same text as Version_str.
    ''' </summary>
    eLastTranslatedString = 233
    NotInLanguageDatabase_str = 234
    ''' <summary>
    ''' Has no Integer counterpart in the constant list, but LocGetStr still returns text for it.
    ''' </summary>
    LocGuru_32 = 235
  End Enum

  ''' <summary>
  ''' Gets display text in two steps: the Select Case picks an English literal, then GetLocalString
  ''' uses that literal as the lookup key into asLocValue. Each literal is therefore both the
  ''' fallback text and the key. Editing a literal here stops it from matching its row in the data
  ''' file until that row's first field is changed the same way. IDs that share a literal, such as
  ''' Hardcode66_str and Hardcode166_str (both "Search"), always share one translation.
  ''' </summary>
  Public Function LocGetStr(eStrID As ELocGuruStringID) As String
    ' Starts empty, so an ID with no Case below leaves "" here, and GetLocalString returns that
    ' unchanged without searching.
    Dim sRet As String = ""

    Select Case eStrID
      Case ELocGuruStringID.AppTitle_str : sRet = "Localization Guru Sample Application"
      Case ELocGuruStringID.AreYouSure_str : sRet = "Are you sure?"
      ' Placeholders such as %s and {\r} are returned as they stand; this function does not
      ' replace them, and a translation comes back exactly as stored in the data file.
      Case ELocGuruStringID.ExportStrings_str : sRet = "Export application strings to Language Database %s{\r}{\r}Are you sure?"

      Case ELocGuruStringID.Feature0_str : sRet = "Localization Guru Advantages"
      Case ELocGuruStringID.Feature1_str : sRet = "Repertories"
      Case ELocGuruStringID.Feature2_str : sRet = "Remedy Compare"
      Case ELocGuruStringID.Feature3_str : sRet = "Remedies Screen"
      Case ELocGuruStringID.Feature4_str : sRet = "Dictionary"
      Case ELocGuruStringID.Feature5_str : sRet = "Repertorised Clipboard"
      Case ELocGuruStringID.Feature6_str : sRet = "Explorer Trees"
      Case ELocGuruStringID.Feature7_str : sRet = "Clipboard"
      Case ELocGuruStringID.Feature8_str : sRet = "Rubrics"
      Case ELocGuruStringID.Feature9_str : sRet = "Grades"
      Case ELocGuruStringID.Feature10_str : sRet = "Alphabetical"
      Case ELocGuruStringID.Feature11_str : sRet = "Totality"
      Case ELocGuruStringID.Feature12_str : sRet = "Weighted"
      Case ELocGuruStringID.Feature13_str : sRet = "Incidence"
      Case ELocGuruStringID.Feature14_str : sRet = "Expert"
      Case ELocGuruStringID.Feature15_str : sRet = "Eliminating"
      Case ELocGuruStringID.Feature16_str : sRet = "Insights"
      Case ELocGuruStringID.Feature17_str : sRet = "Rubrics and Alpha"
      Case ELocGuruStringID.Feature18_str : sRet = "None"
      Case ELocGuruStringID.Feature19_str : sRet = "Kingdoms"
      Case ELocGuruStringID.Feature20_str : sRet = "Families"
      Case ELocGuruStringID.Feature21_str : sRet = "Periodic"
      Case ELocGuruStringID.Feature22_str : sRet = "Frequency"
      Case ELocGuruStringID.Feature23_str : sRet = "Miasmatic"
      Case ELocGuruStringID.Feature24_str : sRet = "States"
      Case ELocGuruStringID.Feature25_str : sRet = "Generals"
      Case ELocGuruStringID.Feature26_str : sRet = "Chart"
      Case ELocGuruStringID.Feature27_str : sRet = "Cylinders"
      Case ELocGuruStringID.Feature28_str : sRet = "Columns"
      Case ELocGuruStringID.Feature29_str : sRet = "Bar"
      Case ELocGuruStringID.Feature30_str : sRet = "Family"
      Case ELocGuruStringID.Feature31_str : sRet = "Kingdom"

      Case ELocGuruStringID.HardCode1_str : sRet = "Copy"
      Case ELocGuruStringID.HardCode2_str : sRet = "Working with cases"
      Case ELocGuruStringID.HardCode3_str : sRet = "Start a new case"
      Case ELocGuruStringID.HardCode4_str : sRet = "Open a previous case"
      Case ELocGuruStringID.HardCode5_str : sRet = "Save current case"
      Case ELocGuruStringID.HardCode6_str : sRet = "Edit case details"
      Case ELocGuruStringID.HardCode7_str : sRet = "Using the repertories"
      Case ELocGuruStringID.Hardcode8_str : sRet = "Browse repertories"
      Case ELocGuruStringID.Hardcode9_str : sRet = "Search repertories"
      Case ELocGuruStringID.HardCode10_str : sRet = "Change repertory/chapter"
      Case ELocGuruStringID.HardCode11_str : sRet = "Hide/show remedies"
      Case ELocGuruStringID.HardCode12_str : sRet = "Working with rubrics"
      Case ELocGuruStringID.Hardcode13_str : sRet = "Add rubric to case"
      Case ELocGuruStringID.HardCode14_str : sRet = "Remove rubric from case"
      Case ELocGuruStringID.HardCode15_str : sRet = "Compress/expand subrubrics"
      Case ELocGuruStringID.HardCode16_str : sRet = "See my case"
      Case ELocGuruStringID.HardCode17_str : sRet = "Repertorising"
      Case ELocGuruStringID.HardCode18_str : sRet = "Repertorise case"
      Case ELocGuruStringID.HardCode19_str : sRet = "Change type of analysis"
      Case ELocGuruStringID.HardCode20_str : sRet = "Change the presentation"
      Case ELocGuruStringID.HardCode21_str : sRet = "Print repertorisation"
      Case ELocGuruStringID.HardCode22_str : sRet = "Using materia medicas"
      Case ELocGuruStringID.HardCode23_str : sRet = "Browse books"
      Case ELocGuruStringID.HardCode24_str : sRet = "Search books"
      Case ELocGuruStringID.HardCode25_str : sRet = "Remedies and Families"
      Case ELocGuruStringID.Hardcode26_str : sRet = "Search remedies"
      Case ELocGuruStringID.Hardcode27_str : sRet = "Browse remedies"
      Case ELocGuruStringID.HardCode28_str : sRet = "Compare rx"
      Case ELocGuruStringID.HardCode29_str : sRet = "Pictures And Sound"
      Case ELocGuruStringID.HardCode30_str : sRet = "Keynotes"
      Case ELocGuruStringID.HardCode31_str : sRet = "Relationships"
      Case ELocGuruStringID.HardCode32_str : sRet = "Materia Medica"
      Case ELocGuruStringID.HardCode33_str : sRet = "Miasms"
      Case ELocGuruStringID.HardCode34_str : sRet = "Size"
      Case ELocGuruStringID.HardCode35_str : sRet = "Sizes"
      Case ELocGuruStringID.HardCode36_str : sRet = "Author"
      Case ELocGuruStringID.HardCode37_str : sRet = "Please type a name to refer to the combination rubric"
      Case ELocGuruStringID.HardCode38_str : sRet = "Including"
      Case ELocGuruStringID.HardCode39_str : sRet = "Excluding"
      Case ELocGuruStringID.HardCode40_str : sRet = "Rubrics Count"
      Case ELocGuruStringID.HardCode41_str : sRet = "Analysis"
      Case ELocGuruStringID.HardCode42_str : sRet = "Order"
      Case ELocGuruStringID.HardCode43_str : sRet = "Filters"
      Case ELocGuruStringID.HardCode44_str : sRet = "Presentation"
      Case ELocGuruStringID.HardCode45_str : sRet = "Available connections"
      Case ELocGuruStringID.HardCode46_str : sRet = "Selected connections"
      Case ELocGuruStringID.HardCode47_str : sRet = "You can only have up to 10 connections for a rubric"
      Case ELocGuruStringID.HardCode48_str : sRet = "Rubric"
      Case ELocGuruStringID.HardCode49_str : sRet = "Available"
      Case ELocGuruStringID.HardCode50_str : sRet = "Selected"
      Case ELocGuruStringID.HardCode51_str : sRet = "About"
      Case ELocGuruStringID.HardCode52_str : sRet = "Matches"
      Case ELocGuruStringID.HardCode53_str : sRet = "Printed from Vision"
      Case ELocGuruStringID.HardCode54_str : sRet = "Chapters in"
      Case ELocGuruStringID.HardCode55_str : sRet = "Grade Total"
      Case ELocGuruStringID.HardCode56_str : sRet = "Weighted Total"
      Case ELocGuruStringID.HardCode57_str : sRet = "Incidence Total"
      Case ELocGuruStringID.HardCode58_str : sRet = "Expert Total"
      Case ELocGuruStringID.HardCode59_str : sRet = "Eliminating Total"
      Case ELocGuruStringID.HardCode60_str : sRet = "Total Count"
      Case ELocGuruStringID.HardCode61_str : sRet = "Preparing library for first use"
      Case ELocGuruStringID.Hardcode62_str : sRet = "Forecolour"
      Case ELocGuruStringID.Hardcode63_str : sRet = "Background"
      Case ELocGuruStringID.Hardcode64_str : sRet = "Show pointer"
      Case ELocGuruStringID.Hardcode65_str : sRet = "Progress"
      Case ELocGuruStringID.Hardcode66_str : sRet = "Search"
      Case ELocGuruStringID.Hardcode67_str : sRet = "Weight"
      Case ELocGuruStringID.Hardcode68_str : sRet = "Strange"
      Case ELocGuruStringID.Hardcode69_str : sRet = "Small"
      Case ELocGuruStringID.Hardcode70_str : sRet = "Significance"
      Case ELocGuruStringID.Hardcode71_str : sRet = "Caus"
      Case ELocGuruStringID.Hardcode72_str : sRet = "Elim"
      Case ELocGuruStringID.Hardcode73_str : sRet = "Free space"
      Case ELocGuruStringID.Hardcode74_str : sRet = "Screen resolution"
      Case ELocGuruStringID.Hardcode75_str : sRet = "Select all"
      Case ELocGuruStringID.Hardcode76_str : sRet = "Deselect all"
      Case ELocGuruStringID.Hardcode77_str : sRet = "Are you sure you want to remove"
      Case ELocGuruStringID.Hardcode78_str : sRet = "from 'My Notes'"
      Case ELocGuruStringID.Hardcode79_str : sRet = "Multiple rubrics"
      Case ELocGuruStringID.Hardcode80_str : sRet = "My Notes"
      Case ELocGuruStringID.Hardcode81_str : sRet = "Insert name of new book"
      Case ELocGuruStringID.Hardcode82_str : sRet = "Miasm Types"
      Case ELocGuruStringID.Hardcode83_str : sRet = "Sorry! This book cannot be printed"
      Case ELocGuruStringID.Hardcode84_str : sRet = "You must restart Vision for the changes to be effected"
      Case ELocGuruStringID.Hardcode85_str : sRet = "Ready to begin new case - click OK to continue"
      Case ELocGuruStringID.Hardcode86_str : sRet = "Do you want to save your current case?"
      Case ELocGuruStringID.Hardcode87_str : sRet = "files"
      Case ELocGuruStringID.Hardcode88_str : sRet = "Open file"
      Case ELocGuruStringID.Hardcode89_str : sRet = "You must repertorise a clipboard first"
      Case ELocGuruStringID.Hardcode90_str : sRet = "Rep Symp"
      Case ELocGuruStringID.Hardcode91_str : sRet = "Rep Remedy"
      Case ELocGuruStringID.Hardcode92_str : sRet = "Rep Cell"
      Case ELocGuruStringID.Hardcode93_str : sRet = "Grade"
      Case ELocGuruStringID.Hardcode94_str : sRet = "No items found"
      Case ELocGuruStringID.Hardcode95_str : sRet = "You must specify a chapter name and a word to search for"
      Case ELocGuruStringID.Hardcode96_str : sRet = "You must specify a valid chapter name - the autotype function helps you with this"
      Case ELocGuruStringID.Hardcode97_str : sRet = "You may only use words/letter patterns of three letters or more in a search"
      Case ELocGuruStringID.Hardcode98_str : sRet = "This is not a combined rubric"
      Case ELocGuruStringID.Hardcode99_str : sRet = "Select remedies to compare"
      Case ELocGuruStringID.Hardcode100_str : sRet = "Please select chapter(s) to search"
      Case ELocGuruStringID.Hardcode101_str : sRet = "Sorry! This book cannot be copied"
      Case ELocGuruStringID.Hardcode102_str : sRet = "End of search"
      Case ELocGuruStringID.Hardcode103_str : sRet = "Unable to access this data"
      Case ELocGuruStringID.Hardcode104_str : sRet = "You have not yet selected any rubrics to your case. Vision cannot repertorise. Click OK to continue"
      Case ELocGuruStringID.Hardcode105_str : sRet = "You have not yet selected any rubrics to add to your case. Click OK to continue"
      Case ELocGuruStringID.Hardcode106_str : sRet = "Save file"
      Case ELocGuruStringID.Hardcode107_str : sRet = "The path/filename is too long to store in your Cases and Visits"
      Case ELocGuruStringID.Hardcode108_str : sRet = "Do you want to select a new filename?"
      Case ELocGuruStringID.Hardcode109_str : sRet = "Unable to save this file"
      Case ELocGuruStringID.Hardcode110_str : sRet = "There is a case in progress. Do you want to save this information?"
      Case ELocGuruStringID.Hardcode111_str : sRet = "Do you want to change to a different repertory?"
      Case ELocGuruStringID.Hardcode112_str : sRet = "Are you sure you want to reset ALL settings to the defaults?"
      Case ELocGuruStringID.Hardcode113_str : sRet = "Your connections have become unsynchronized.  Do you want them resynchronized?"
      Case ELocGuruStringID.Hardcode114_str : sRet = "There appears to be a case in progress.  Possibly your last use of Vision terminated incorrectly.  Do you want to reload this case?"
      Case ELocGuruStringID.Hardcode115_str : sRet = "Images"
      Case ELocGuruStringID.Hardcode116_str : sRet = "Select background file"
      Case ELocGuruStringID.Hardcode117_str : sRet = "Contact Draleza for assistance"
      Case ELocGuruStringID.Hardcode118_str : sRet = "Mouse device driver - error 122"
      Case ELocGuruStringID.Hardcode119_str : sRet = "Insufficient screen colours for analysis change - error 244"
      Case ELocGuruStringID.Hardcode120_str : sRet = "Cannot process; screen resolution problem - error 388"
      Case ELocGuruStringID.Hardcode121_str : sRet = "Essential files are missing"
      Case ELocGuruStringID.Hardcode122_str : sRet = "No hardware protection detected"
      Case ELocGuruStringID.Hardcode123_str : sRet = "Hardware configuration problem: error 777"
      Case ELocGuruStringID.Hardcode126_str : sRet = "Please contact Draleza or your local agent"
      ' This key is built at run time from Application.ProductName, so it matches only a table row
      ' whose first field holds the full sentence with that name already in it.
      Case ELocGuruStringID.Hardcode127_str : sRet = "Do you want to quit " & Application.ProductName & "?"
      Case ELocGuruStringID.Hardcode128_str : sRet = "New book"
      Case ELocGuruStringID.Hardcode129_str : sRet = "Browse Major Kingdoms"
      Case ELocGuruStringID.Hardcode130_str : sRet = "Browse Families"
      Case ELocGuruStringID.Hardcode131_str : sRet = "Major Kingdoms"
      Case ELocGuruStringID.Hardcode132_str : sRet = "Copied to clipboard"
      Case ELocGuruStringID.Hardcode133_str : sRet = "No relationships available"
      Case ELocGuruStringID.Hardcode134_str : sRet = "Hyperlink not found"
      Case ELocGuruStringID.Hardcode135_str : sRet = "Your selected rubric has been added to clipboard A. Click OK to continue"
      Case ELocGuruStringID.Hardcode136_str : sRet = "Unable to print: ensure you have selected a book and chapter"
      Case ELocGuruStringID.Hardcode137_str : sRet = "Move selected rubrics down"
      Case ELocGuruStringID.Hardcode138_str : sRet = "Move selected rubrics up"
      Case ELocGuruStringID.Hardcode139_str : sRet = "Select all/none"
      Case ELocGuruStringID.Hardcode140_str : sRet = "Delete selected rubrics from this clipboard"
      Case ELocGuruStringID.Hardcode141_str : sRet = "Delete selected rubrics from all clipboards"
      Case ELocGuruStringID.Hardcode142_str : sRet = "Repertorise this clipboard"
      Case ELocGuruStringID.Hardcode143_str : sRet = "View multimedia entry for selected rubric"
      Case ELocGuruStringID.Hardcode144_str : sRet = "Copy selected rubrics to Windows clipboard"
      Case ELocGuruStringID.Hardcode145_str : sRet = "Combine selected rubrics"
      Case ELocGuruStringID.Hardcode146_str : sRet = "Uncombine selected rubrics"
      Case ELocGuruStringID.Hardcode147_str : sRet = "Mark selected rubrics as 'Causative'"
      Case ELocGuruStringID.Hardcode148_str : sRet = "Mark selected rubrics as 'Eliminative'"
      Case ELocGuruStringID.Hardcode149_str : sRet = "Set selected rubrics weighting to"
      Case ELocGuruStringID.Hardcode150_str : sRet = "Print clipboard"
      Case ELocGuruStringID.Hardcode151_str : sRet = "View remedies"
      Case ELocGuruStringID.Hardcode152_str : sRet = "Undo"
      Case ELocGuruStringID.Hardcode153_str : sRet = "Hierarchic repertory"
      Case ELocGuruStringID.Hardcode154_str : sRet = "Readme"
      Case ELocGuruStringID.Hardcode155_str : sRet = "Dongle diagnostic"
      Case ELocGuruStringID.Hardcode156_str : sRet = "Processor"
      Case ELocGuruStringID.Hardcode157_str : sRet = "Number of Processors"
      Case ELocGuruStringID.Hardcode158_str : sRet = "Import Cara case"
      Case ELocGuruStringID.Hardcode159_str : sRet = "Feeling"
      Case ELocGuruStringID.Hardcode160_str : sRet = "Repertorisation"
      Case ELocGuruStringID.Hardcode161_str : sRet = "Browse Detailed Kingdoms"
      Case ELocGuruStringID.Hardcode162_str : sRet = "Detailed Kingdoms"
      Case ELocGuruStringID.Hardcode163_str : sRet = "Detailed Sub Kingdoms"
      Case ELocGuruStringID.Hardcode164_str : sRet = "Repertorised Detailed Kingdoms"
      Case ELocGuruStringID.Hardcode165_str : sRet = "Browse Detailed Sub Kingdoms"
      Case ELocGuruStringID.Hardcode166_str : sRet = "Search"
      Case ELocGuruStringID.Hardcode167_str : sRet = "Browse"
      Case ELocGuruStringID.Hardcode168_str : sRet = "Click OK to continue"
      Case ELocGuruStringID.Hardcode169_str : sRet = "Vision will now position to the first repertory and open it to its first chapter ready for you to use."
      Case ELocGuruStringID.Hardcode170_str : sRet = "Simply click on the repertory you wish to work with on the left side of the screen"
      Case ELocGuruStringID.Hardcode171_str : sRet = "Before you can add a rubric to the case you must select the one you want."
      Case ELocGuruStringID.Hardcode172_str : sRet = "Click your mouse on a rubric (with remedies) to highlight it."
      Case ELocGuruStringID.Hardcode173_str : sRet = "You have not yet selected any rubrics to your case. There are none to remove."
      Case ELocGuruStringID.Hardcode174_str : sRet = "Vision will now present the current case for you. Select the rubric you want to remove by clicking on it with your mouse then click the Delete button."
      Case ELocGuruStringID.Hardcode175_str : sRet = "Vision will now position to the first materia medica and open it to its first remedy ready for use."
      Case ELocGuruStringID.Hardcode176_str : sRet = "Preparing materia medica indices for first time use"
      Case ELocGuruStringID.Hardcode177_str : sRet = "This case was saved with a previous version of Vision.  Uncombine is not supported in cases saved with earlier versions"
      Case ELocGuruStringID.Hardcode178_str : sRet = "Unable to find the file:"
      Case ELocGuruStringID.hardcode179_str : sRet = "It may have moved: use Open instead"
      Case ELocGuruStringID.Hardcode180_str : sRet = "Searching for"
      Case ELocGuruStringID.Hardcode181_str : sRet = "in MM Books using"
      Case ELocGuruStringID.Hardcode182_str : sRet = "You have changed your display settings for the hierarchical search.  Do you want to rebuild all templates to reflect this?"
      Case ELocGuruStringID.Hardcode183_str : sRet = "This feature is only available in the full version of Vision"
      Case ELocGuruStringID.Hardcode185_str : sRet = "Remedy Panel "
      Case ELocGuruStringID.Hardcode187_str : sRet = "but the files are not yet installed"
      Case ELocGuruStringID.Hardcode188_str : sRet = "Rx"
      Case ELocGuruStringID.LocGuru_str : sRet = "No matching remedies"
      Case ELocGuruStringID.LocGuru_32 : sRet = "and all xrefs"

      Case ELocGuruStringID.LongString1_str : sRet = "Values"
      ' The + operators join literals only, so the result is one fixed string, and the whole
      ' joined text, not each piece, is the lookup key.
      Case ELocGuruStringID.LongString2_str : sRet = "If you need to display a" + " long chunk of text then you may need " + "to store it in LocGetStr() in multiple " + "sections so that no section is longer " + "than 255 characters.{\r}{\r}"
      Case ELocGuruStringID.NamesMustBeUnique0_str : sRet = "It is best to split the sections at a " + "sentence boundary so that when the " + "translated sections are concatenated " + "by the application you will not have a language " + "syntax problem."
      Case ELocGuruStringID.NamesMustBeUnique1_str : sRet = "Names must be" + " unique"

      ' The key includes the %s itself, so the row in the data file must hold this literal text
      ' with %s in it, not a filled-in version.
      Case ELocGuruStringID.NamesMustBeUnique_str : sRet = "%s names must be unique"
      Case ELocGuruStringID.OpenLangDB_str : sRet = "Open a Language Database"

        ' Not localizable so English fallback will always be used
      Case ELocGuruStringID.NotInLanguageDatabase_str : sRet = "This string will not be exported to the Language Database " & _
                                   "because its enum value is placed after eLastTranslatedString in the " & _
                                   "eLocGuruStringID enum definition."
      Case ELocGuruStringID.PleaseSeeCode_str : sRet = "Please see the code in %s for some examples of using LocGuru.GetS() to handle application strings."
      Case ELocGuruStringID.String1_str : sRet = "This string has one argument (%s)"
      Case ELocGuruStringID.String2_str : sRet = "This string has two arguments (%s) and (%s)"
      Case ELocGuruStringID.Version_str : sRet = "Version:"
      ' Returns the same text as Version_str, so both IDs look up the same row.
      Case ELocGuruStringID.eLastTranslatedString : sRet = "Version:"
    End Select

    ' If asLocValue has no row for sRet, or was never loaded, GetLocalString hands back sRet, so
    ' the English text is what gets shown.
    Return (GetLocalString(sRet))
  End Function

  ''' <summary>
  ''' Fills asLang and asLocValue from a data file next to the application. It prefers LocData.dta,
  ''' read through a BinaryReader, and otherwise reads LocData.dat line by line. In both forms the
  ''' first line becomes asLang, each later line becomes a string array split on colons, and the
  ''' rows are sorted by first field for GetLocalString's binary search. Errors are swallowed, so a
  ''' failed load leaves the variables as the failing step left them, and lookups then fall back to
  ''' English.
  ''' </summary>
  Public Sub LoadLocalString()
    Dim Filestream As System.IO.FileStream
    Dim BinaryReader As System.IO.BinaryReader
    ' sAppPath is joined directly to the file name, so it must end with a path separator for this
    ' check and the open below to find the file.
    If System.IO.File.Exists(sAppPath & "LocData.dta") Then
      Try
        Filestream = New System.IO.FileStream(sAppPath & "LocData.dta", IO.FileMode.Open)
        ' Characters are decoded with fEncU, so the file must be written in that encoding for
        ' PeekChar and ReadChar to return the intended characters.
        BinaryReader = New System.IO.BinaryReader(Filestream, fEncU)
        Dim sb As New System.Text.StringBuilder()
        ' PeekChar returns the code of the next character without consuming it. Reading stops at a
        ' code equal to Feature6_str (10) or Feature9_str (13), the line-feed and carriage-return
        ' codes, so this gathers the first line. If no such character exists, PeekChar returns -1
        ' at end of stream, which matches neither value. ReadChar then throws, ending the load in
        ' the outer Catch.
        While (BinaryReader.PeekChar <> Feature6_str And BinaryReader.PeekChar <> Feature9_str)
          sb.Append(BinaryReader.ReadChar)
        End While
        ' Consumes the single terminator that stopped the loop. With a CR LF ending only the CR is
        ' taken here; the LF is left for the record loop below, which reads it as an empty record
        ' and drops it.
        BinaryReader.ReadChar()
        ' The header line is split on colons, and its fields become asLang.
        asLang = sb.ToString.Split(":")
        ' Drops characters from the front of the first header field until its first character is
        ' one found in ValidChars. If every character is dropped, Substring(0, 1) on the empty
        ' string throws, and the load ends in the outer Catch before asLocValue is replaced.
        While ValidChars.IndexOf(asLang(0).Substring(0, 1)) < 0
          asLang(0) = asLang(0).Remove(0, 1)
        End While
        ' A new list replaces any earlier one, so calling this again reloads the table rather than
        ' appending to it.
        asLocValue = New ArrayList
        ' One pass per record: collect characters up to a terminator, consume the terminator, and
        ' keep the record only if it had any text.
        While BinaryReader.BaseStream.Position < BinaryReader.BaseStream.Length
          sb = New System.Text.StringBuilder()
          ' Same terminator test as the header loop. The end-of-stream check inside lets a last
          ' line with no terminator be read up to the end, instead of calling ReadChar past it.
          While (BinaryReader.PeekChar <> Feature6_str And BinaryReader.PeekChar <> Feature9_str)
            sb.Append(BinaryReader.ReadChar)
            If Not (BinaryReader.BaseStream.Position < BinaryReader.BaseStream.Length) Then Exit While
          End While
          Try
            ' Skips the terminator. The position guard and the empty Catch keep a read at the very
            ' end from aborting the whole load.
            If BinaryReader.BaseStream.Position < BinaryReader.BaseStream.Length Then BinaryReader.ReadChar()
          Catch ex As Exception

          End Try

          ' Empty records come from the LF after a CR, from blank lines and from a trailing
          ' terminator, and are not added. Fields are split on every colon with no escaping, so
          ' neither a key nor a translation can contain a colon. Field 0 is the key GetLocalString
          ' searches, and field n - 1 is the text for language number n. Example: "Copy:Kopie"
          ' gives {"Copy", "Kopie"}, and with nLangNum = 2 a lookup of "Copy" returns "Kopie".
          If sb.Length > 0 Then asLocValue.Add(sb.ToString.Split(":"))
        End While
        ' Sorting by field 0 is what makes the binary search in GetLocalString valid. LComparer
        ' orders with String.CompareTo while the search compares with StrComp in text mode, and
        ' the search finds every key only when both put the keys in the same order.
        asLocValue.Sort(New LComparer)
      Catch Err As Exception

      Finally
        ' Closes whatever was opened, even after an error; the IsNothing checks cover a failure
        ' that happened before the reader or stream was created.
        If Not IsNothing(BinaryReader) Then BinaryReader.Close()
        If Not IsNothing(Filestream) Then Filestream.Close()
      End Try
    Else
      Dim fileNo As Integer
      Dim buf() As String
      Try
        ' FreeFile supplies an unused file number for the Visual Basic file functions used in this
        ' branch.
        fileNo = FreeFile()
        ' Opened read-only for sequential input. If this file is missing too, FileOpen throws, the
        ' empty Catch swallows it, and asLang and asLocValue keep their earlier values.
        FileOpen(fileNo, sAppPath & "LocData.dat", OpenMode.Input, OpenAccess.Read)
        ' An empty file leaves asLang and asLocValue untouched.
        If Not EOF(fileNo) Then
          ' LineInput reads up to the line end and strips it, so no terminator filtering is needed
          ' here, unlike the .dta branch.
          asLang = LineInput(fileNo).Split(":")
          asLocValue = New ArrayList
          While Not EOF(fileNo)
            ' Every remaining line is added, blank ones included. A blank line becomes a
            ' one-element array holding "", which sorts ahead of every other key.
            buf = LineInput(fileNo).Split(":")
            asLocValue.Add(buf)
          End While
          ' Same sort as the .dta branch, and needed for the same binary search.
          asLocValue.Sort(New LComparer)
        End If
      Catch
      Finally
        FileClose(fileNo)
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Translates one English text into the current language. It binary-searches asLocValue on field
  ''' 0, then picks column nLangNum - 1, falling back to field 0 when that column is empty. Every
  ''' failure path returns Searched itself, so callers always get displayable text. Failures include
  ''' a missing key, a table that was never loaded and a row too short for nLangNum.
  ''' </summary>
  Public Function GetLocalString(Searched As String) As String
    '#' Description: May receive a null, an empty or a single string
    '#' if null or empty return empty
    '#' if has a value, search text for empty, null or single char
    '#' always return the search result
    '#' if any errors occur return search key as value

    Try

      ' Nothing becomes an empty string, while "" and "-" come back as they are without a search.
      If Searched Is Nothing Then
        Return ("")
      ElseIf Searched.Length = 0 Then
        Return (Searched)
      ElseIf Searched = "-" Then
        Return (Searched)
      End If

      Dim i As Integer
      Dim j As Integer
      Dim ix As Integer
      Dim nSearchedLang As Integer
      ' Stays -1 unless the search hits, so the range check further down passes only on a match.
      nSearchedLang = -1
      i = 0
      ' The search window is i to j over the sorted rows. An empty list starts with j = -1, so i >
      ' j at once and Searched is returned.
      j = asLocValue.Count - 1

      While True
        If i > j Then
          Return (Searched)
        Else
          ' Integer division picks the middle row. Example with 7 rows and the key stored at index
          ' 5: ix = 3 sorts lower, so i becomes 4, then ix = (4 + 6) \ 2 = 5 matches.
          ix = (i + j) \ 2
          ' StrComp in text mode ignores case and returns only -1, 0 or 1, so the three Cases
          ' cover every result. -1 means the row's key sorts before Searched and the window moves
          ' right; 1 means it sorts after and the window moves left.
          Select Case StrComp(asLocValue(ix)(0), Searched, CompareMethod.Text)
            Case 0
              nSearchedLang = ix
              Exit While
            Case -1
              i = ix + 1
            Case 1
              j = ix - 1
          End Select
        End If
      End While

      If nSearchedLang >= 0 And nSearchedLang <= asLocValue.Count - 1 Then
        ' nLangNum counts languages from 1, with 1 naming field 0, the key itself. A value of 0 or
        ' below also returns field 0.
        If nLangNum > 0 Then
          ' An empty translation falls back to the key text, so a row may leave some languages
          ' blank. Example: row {"Copy", ""} with nLangNum = 2 returns "Copy".
          If CStr(asLocValue(nSearchedLang)(nLangNum - 1)).Length = 0 Then
            Return (asLocValue(nSearchedLang)(0))
          Else
            Return asLocValue(nSearchedLang)(nLangNum - 1)
          End If
        Else
          Return (asLocValue(nSearchedLang)(0))
        End If
      Else
        Return (Searched)
      End If
    Catch
      ' Reached on any exception, such as asLocValue being Nothing or nLangNum pointing past the
      ' end of the found row.
      Return (Searched)

    End Try
  End Function

  ''' <summary>
  ''' Same lookup as the one-argument GetLocalString, but the language number is passed in rather
  ''' than read from nLangNum. Text can therefore be fetched in any loaded language without changing
  ''' the current one.
  ''' </summary>
  Public Function GetLocalString(Searched As String, nLang As Integer) As String
    '#' Description: May receive a null, an empty or a single string
    '#' if null or empty return empty
    '#' if has a value, search text for empty, null or single char
    '#' always return the search result
    '#' if any errors occur return search key as value

    Try
      ' 0 is treated as language 1, which selects field 0, the key. Negative values also fall
      ' through to the field 0 branch below.
      If nLang = 0 Then nLang = 1

      ' There is no Nothing check here: a Nothing Searched throws on .Length and the Catch returns
      ' Nothing, whereas the one-argument form returns "".
      If Searched.Length = 0 Then
        Return (Searched)
      ElseIf Searched = "-" Then
        Return (Searched)
      End If

      Dim i As Integer
      Dim j As Integer
      Dim ix As Integer
      Dim nSearchedLang As Integer
      nSearchedLang = -1
      i = 0
      j = asLocValue.Count - 1

      While True
        If i > j Then
          Return (Searched)
        Else
          ix = (i + j) \ 2
          ' Same binary search as above, with the same requirement that asLocValue be sorted by
          ' field 0.
          Select Case StrComp(asLocValue(ix)(0), Searched, CompareMethod.Text)
            Case 0
              nSearchedLang = ix
              Exit While
            Case -1
              i = ix + 1
            Case 1
              j = ix - 1
          End Select
        End If
      End While

      If nSearchedLang >= 0 And nSearchedLang <= asLocValue.Count - 1 Then
        If nLang > 0 Then
          ' nLang - 1 must fall within the found row. A larger nLang throws, and the Catch returns
          ' Searched rather than the stored key.
          If CStr(asLocValue(nSearchedLang)(nLang - 1)).Length = 0 Then
            Return (asLocValue(nSearchedLang)(0))
          Else
            Return (asLocValue(nSearchedLang)(nLang - 1))
          End If
        Else
          Return (asLocValue(nSearchedLang)(0))
        End If
      Else
        Return (Searched)
      End If
    Catch
      Return (Searched)

    End Try
  End Function

  ''' <summary>
  ''' Maps text in the current language back to its key, field 0. It scans every row and compares
  ''' field nLangNum - 1 with Searched in text mode. The scan is linear because rows are sorted only
  ''' by field 0, so the translated column has no order to search by.
  ''' </summary>
  Public Function GetEnglishString(Searched As String) As String
    Dim i As Integer
    Dim j As Integer
    Dim ix As Integer
    Dim nSearchedEng As Integer

    Try
      If Searched.Length = 0 Then
        Return (Searched)
      ElseIf Searched = "-" Then
        Return (Searched)
      End If

      nSearchedEng = -1
      i = 0
      j = asLocValue.Count - 1

      ' Rows too short for nLangNum throw inside the inner Try and are skipped. If nLangNum is 0,
      ' the index is -1 for every row, so no row can match.
      For ix = 0 To asLocValue.Count - 1
        Try
          ' The first matching row wins when two keys share the same translation.
          If StrComp(asLocValue(ix)(nLangNum - 1), Searched, CompareMethod.Text) = 0 Then
            Exit For
          End If
        Catch

        End Try
      Next

      ' After Exit For, ix is the matching row. When the loop runs to completion, Visual Basic
      ' leaves ix one past the upper bound: with 3 rows and no match ix is 3, which fails the
      ' range check, and Searched is returned.
      nSearchedEng = ix

      If nSearchedEng >= 0 And nSearchedEng <= asLocValue.Count - 1 Then
        Return (asLocValue(nSearchedEng)(0))
      End If
      Return (Searched)
    Catch
      ' Reached when asLocValue or Searched is Nothing, since either throws before the scan
      ' begins.
      Return (Searched)
    End Try
  End Function

  ''' <summary>
  ''' Maps a display name back to a database value for one of a few named fields. Each call loads
  ''' the whole matching table into a DataView and finds the row by its sort column. An sfield that
  ''' is not listed, and any failure, returns Searched unchanged.
  ''' </summary>
  Public Function GetEnglishString(Searched As String, sfield As String) As String
    '#' Description: May receive a null, an empty or a single string
    '#' if null or empty return empty
    '#' if has a value, search text for empty, null or single char then look up in the Language Database
    '#' always return the search result
    '#' if any errors occur return search key as value

    Dim dv As DataView
    Dim i As Integer
    Try
      If Searched.Length = 0 Then
        Return (Searched)
      ElseIf Searched = "-" Then
        Return (Searched)
      End If
      ' Option Compare Text makes these Case labels match regardless of case, so "families"
      ' selects the Families branch.
      Select Case sfield
        ' Both names read the same Classifications table and return the same column.
        Case "Kingdoms", "Classifications"
          ' FillDataView and OledbConnection1 supply a fresh view of the full table on each call.
          ' Nothing is kept between calls, so every lookup reads the table again.
          dv = FillDataView("Select * from Classifications;", OledbConnection1)
          ' DataView.Find searches only the sort key, so Sort has to be set before Find; the
          ' column searched is the one named in sClassText.
          dv.Sort = sClassText
          ' Find returns the index of a row whose sort value equals Searched, or -1 when none
          ' does.
          i = dv.Find(Searched)
          If i > -1 Then
            ' The answer is read from the "Class Text" column of the found row, whatever column
            ' sClassText named for the search.
            Return (dv(i)("Class Text"))
          Else
            Return (Searched)
          End If
        Case "Sub Class 1"
          dv = FillDataView("Select * from [Sub Class 1];", OledbConnection1)
          dv.Sort = sSubClass1Name
          i = dv.Find(Searched)
          If i > -1 Then
            Return (dv(i)("Sub Class 1 Name"))
          Else
            Return (Searched)
          End If
        Case "Sub Class 2"
          dv = FillDataView("Select * from [Sub Class 2];", OledbConnection1)
          dv.Sort = sSubClass2Name
          i = dv.Find(Searched)
          If i > -1 Then
            ' This result column is spelled "Sub-Class 2 Name" with a hyphen, unlike the table
            ' name in the query.
            Return (dv(i)("Sub-Class 2 Name"))
          Else
            Return (Searched)
          End If
        Case "Families"
          dv = FillDataView("Select * from Families;", OledbConnection1)
          dv.Sort = sFamilyText
          i = dv.Find(Searched)
          If i > -1 Then
            Return (dv(i)("Family Text"))
          Else
            Return (Searched)
          End If
        Case "States"
          dv = FillDataView("Select * from States;", OledbConnection1)
          dv.Sort = sStateTypeText
          i = dv.Find(Searched)
          If i > -1 Then
            Return (dv(i)("StateTypeText"))
          Else
            Return (Searched)
          End If
        ' Any other field name skips the database and returns the input.
        Case Else
          Return (Searched)
      End Select

    Catch

    End Try
    ' Also reached after the empty Catch, so a database error, a missing column or a Nothing
    ' Searched all end here with the input returned.
    Return (Searched)
  End Function

  ''' <summary>
  ''' Orders the colon-split rows of asLocValue by their first field, so ArrayList.Sort can arrange
  ''' them for the binary search in GetLocalString.
  ''' </summary>
  Friend Class LComparer
    Implements IComparer
    ''' <summary>
    ''' x and y are string arrays from Split, indexed through late binding, so each needs at least
    ''' one element; Split always yields one, even for an empty line.
    ''' </summary>
    Friend Function Compare(ByVal x As Object, _
    ByVal y As Object) As Integer _
    Implements IComparer.Compare
      Dim sX As String = x(0)
      Dim sY As String = y(0)
      ' String.CompareTo uses the current culture's ordering and case rules. GetLocalString's
      ' StrComp text comparison has to agree with this order for every key to be found.
      Return sX.CompareTo(sY)
    End Function
  End Class

End Module
