Partial Public Class win_ColorPalette
    Inherits System.Windows.Controls.UserControl

#Region "ColorPalette"
    ''' <summary>
    ''' Returns a list of n colors equally spaced from the specified palette.
    ''' </summary>
    ''' <param name="n">n int colors equally spaced across specified palette.</param>
    ''' <param name="palette">Name of palette to be created.</param>
    Public Function GetColors(ByVal palette As String, ByVal n As Integer) As List(Of Drawing.Color)
        ' The method builds the defined colours for the named scheme into pal. It then either
        ' returns pal unchanged, when pal already holds n colours, or resamples it along a 0-to-1
        ' axis with a linear blend per channel. Each call builds new lists, so a caller may modify
        ' the result without affecting later calls. A name that matches no Case leaves pal empty.
        ' By n, the outcomes are: n = 1, n = 0 or any negative n returns an empty list for every
        ' name. For "seq", "div" and "qual" names, n of 2 matches no branch, so pal stays empty and
        ' the first read of pal(0) throws; an unknown name with n of 2 or more does the same. That
        ' exception, like any other raised here, is shown in a message box and the function then
        ' returns Nothing. Callers must therefore handle Nothing as well as an empty list.
        Try

            ' Exactly one Case below fills this list, and its Count after the Select decides
            ' whether it is returned as is or resampled. ColorTranslator.FromHtml with a six-digit
            ' "#" code yields alpha 255, so every colour built here is opaque.
            Dim pal As New List(Of Color)

            '----------------
            'Create Palettes
            '----------------
            Select Case palette
                '-----------
                'sequential
                '-----------

                Case "seqYlGn"
                    ' "seq" names: a separate list is stored for each n from 3 to 8, and every n
                    ' of 9 or more takes the 9-entry list, so n above 9 is filled by blending. The
                    ' lists for different n are not prefixes of one another; for example, the n =
                    ' 3 list here is not the start of the n = 4 list. Changing n therefore
                    ' recolours every class, not just the added one. n below 3 matches no branch
                    ' and leaves pal empty.
                    If n = 3 Then
                        ' With n = 3 the list length equals n, so these three entries are returned
                        ' as built. #f7fcb9 and #addd8e are entries 1 and 3 of the 9-entry list
                        ' further down, while #31a354 reappears only in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#f7fcb9"))
                        pal.Add(ColorTranslator.FromHtml("#addd8e"))
                        pal.Add(ColorTranslator.FromHtml("#31a354"))
                    ElseIf n = 4 Then
                        ' The n = 4 to 7 lists all start at #ffffcc, while the n = 8 and 9-or-more
                        ' lists start at #ffffe5, so the first class changes colour when n moves
                        ' from 7 to 8.
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#c2e699"))
                        pal.Add(ColorTranslator.FromHtml("#78c679"))
                        ' The last entry depends on n: #238443 here, #006837 for n = 5 and 6,
                        ' #005a32 for n = 7 and 8, and #004529 for n of 9 or more.
                        pal.Add(ColorTranslator.FromHtml("#238443"))
                    ElseIf n = 5 Then
                        ' The first three entries equal the n = 4 list, and the last two replace
                        ' its #238443 with #31a354 and #006837.
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#c2e699"))
                        pal.Add(ColorTranslator.FromHtml("#78c679"))
                        pal.Add(ColorTranslator.FromHtml("#31a354"))
                        pal.Add(ColorTranslator.FromHtml("#006837"))
                    ElseIf n = 6 Then
                        ' Against n = 5, this list keeps #ffffcc and the last three entries, and
                        ' puts #d9f0a3 and #addd8e where n = 5 had #c2e699.
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#d9f0a3"))
                        pal.Add(ColorTranslator.FromHtml("#addd8e"))
                        pal.Add(ColorTranslator.FromHtml("#78c679"))
                        pal.Add(ColorTranslator.FromHtml("#31a354"))
                        pal.Add(ColorTranslator.FromHtml("#006837"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list; only #41ab5d, #238443 and
                        ' #005a32 differ from it.
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#d9f0a3"))
                        pal.Add(ColorTranslator.FromHtml("#addd8e"))
                        pal.Add(ColorTranslator.FromHtml("#78c679"))
                        pal.Add(ColorTranslator.FromHtml("#41ab5d"))
                        pal.Add(ColorTranslator.FromHtml("#238443"))
                        pal.Add(ColorTranslator.FromHtml("#005a32"))
                    ElseIf n = 8 Then
                        ' The first seven entries match the 9-entry list below, entry for entry.
                        ' Only the last one, #005a32, differs, where that list continues with
                        ' #006837 and #004529.
                        pal.Add(ColorTranslator.FromHtml("#ffffe5"))
                        pal.Add(ColorTranslator.FromHtml("#f7fcb9"))
                        pal.Add(ColorTranslator.FromHtml("#d9f0a3"))
                        pal.Add(ColorTranslator.FromHtml("#addd8e"))
                        pal.Add(ColorTranslator.FromHtml("#78c679"))
                        pal.Add(ColorTranslator.FromHtml("#41ab5d"))
                        pal.Add(ColorTranslator.FromHtml("#238443"))
                        pal.Add(ColorTranslator.FromHtml("#005a32"))
                    ElseIf n >= 9 Then
                        ' n = 9 returns these nine unchanged. For n = 10, diffNew is 1 / 9 ≈
                        ' 0.1111, so sample 1 lies in segment 0 with t ≈ 0.8889. It blends #ffffe5
                        ' toward #f7fcb9 as 255 - 8 × 0.8889 ≈ 247.9, 255 - 3 × 0.8889 ≈ 252.3 and
                        ' 229 - 44 × 0.8889 ≈ 189.9, which CInt makes #f8fcbe.
                        pal.Add(ColorTranslator.FromHtml("#ffffe5"))
                        pal.Add(ColorTranslator.FromHtml("#f7fcb9"))
                        pal.Add(ColorTranslator.FromHtml("#d9f0a3"))
                        pal.Add(ColorTranslator.FromHtml("#addd8e"))
                        pal.Add(ColorTranslator.FromHtml("#78c679"))
                        pal.Add(ColorTranslator.FromHtml("#41ab5d"))
                        pal.Add(ColorTranslator.FromHtml("#238443"))
                        pal.Add(ColorTranslator.FromHtml("#006837"))
                        ' For n = 10, sample 8 lies at about 0.8889 in segment 7, between #006837
                        ' and this entry, with t ≈ 0.1111. Green 104 - 35 × 0.1111 ≈ 100.1 and
                        ' blue 55 - 14 × 0.1111 ≈ 53.4 give #006435.
                        pal.Add(ColorTranslator.FromHtml("#004529"))
                    End If
                ' Same layout as seqYlGn: lists for n = 3 to 8, the 9-entry list for n of 9 or
                ' more, and nothing for n below 3.
                Case "seqYlGnBu"
                    ' The ElseIf chain tests exact values before the open-ended last branch, so
                    ' each n selects at most one list, and a later branch never adds to an earlier
                    ' one.
                    If n = 3 Then
                        ' #edf8b1 and #7fcdbb are entries 1 and 3 of the 9-entry list, while
                        ' #2c7fb8 appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#edf8b1"))
                        pal.Add(ColorTranslator.FromHtml("#7fcdbb"))
                        pal.Add(ColorTranslator.FromHtml("#2c7fb8"))
                    ElseIf n = 4 Then
                        ' #ffffcc begins every list from n = 4 to 7, and n = 8 and above begin
                        ' with #ffffd9. This list's last entry, #225ea8, is entry 6 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#a1dab4"))
                        pal.Add(ColorTranslator.FromHtml("#41b6c4"))
                        pal.Add(ColorTranslator.FromHtml("#225ea8"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#a1dab4"))
                        pal.Add(ColorTranslator.FromHtml("#41b6c4"))
                        pal.Add(ColorTranslator.FromHtml("#2c7fb8"))
                        ' #253494 ends both the n = 5 and n = 6 lists and is entry 7 of the
                        ' 9-entry list, one step short of its last entry.
                        pal.Add(ColorTranslator.FromHtml("#253494"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#c7e9b4"))
                        pal.Add(ColorTranslator.FromHtml("#7fcdbb"))
                        pal.Add(ColorTranslator.FromHtml("#41b6c4"))
                        pal.Add(ColorTranslator.FromHtml("#2c7fb8"))
                        pal.Add(ColorTranslator.FromHtml("#253494"))
                    ElseIf n = 7 Then
                        ' The first four entries equal those of the n = 6 list, and #1d91c0,
                        ' #225ea8 and #0c2c84 replace its last two.
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#c7e9b4"))
                        pal.Add(ColorTranslator.FromHtml("#7fcdbb"))
                        pal.Add(ColorTranslator.FromHtml("#41b6c4"))
                        pal.Add(ColorTranslator.FromHtml("#1d91c0"))
                        pal.Add(ColorTranslator.FromHtml("#225ea8"))
                        ' #0c2c84 closes both the n = 7 and n = 8 lists but is absent from the
                        ' 9-entry list, which ends in #253494 and #081d58.
                        pal.Add(ColorTranslator.FromHtml("#0c2c84"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 equal those of the 9-entry list, so the two lists differ
                        ' only at their last end.
                        pal.Add(ColorTranslator.FromHtml("#ffffd9"))
                        pal.Add(ColorTranslator.FromHtml("#edf8b1"))
                        pal.Add(ColorTranslator.FromHtml("#c7e9b4"))
                        pal.Add(ColorTranslator.FromHtml("#7fcdbb"))
                        pal.Add(ColorTranslator.FromHtml("#41b6c4"))
                        pal.Add(ColorTranslator.FromHtml("#1d91c0"))
                        pal.Add(ColorTranslator.FromHtml("#225ea8"))
                        pal.Add(ColorTranslator.FromHtml("#0c2c84"))
                    ElseIf n >= 9 Then
                        ' For n = 11, diffNew is 0.1. Sample 5 has lookUp 0.5, which equals hi of
                        ' segment 3, so that segment matches first with t = 1 and the sample is
                        ' exactly entry 4, #41b6c4. Sample 1, at t = 0.8, blends #ffffd9 toward
                        ' #edf8b1 into #f1f9b9.
                        pal.Add(ColorTranslator.FromHtml("#ffffd9"))
                        pal.Add(ColorTranslator.FromHtml("#edf8b1"))
                        pal.Add(ColorTranslator.FromHtml("#c7e9b4"))
                        pal.Add(ColorTranslator.FromHtml("#7fcdbb"))
                        pal.Add(ColorTranslator.FromHtml("#41b6c4"))
                        pal.Add(ColorTranslator.FromHtml("#1d91c0"))
                        pal.Add(ColorTranslator.FromHtml("#225ea8"))
                        pal.Add(ColorTranslator.FromHtml("#253494"))
                        ' As the last entry, it is the upper end of segment 7, which every sample
                        ' above 0.875 blends toward when n exceeds 9.
                        pal.Add(ColorTranslator.FromHtml("#081d58"))
                    End If

                ' Lists exist for n = 3 to 8, and n of 9 or more gets 9 entries that the
                ' resampling step stretches when n exceeds 9. n below 3 adds nothing.
                Case "seqGnBu"
                    ' The n >= 9 test comes last in the chain, so every n from 9 upward gets the
                    ' same nine colours and differs only in how they are resampled.
                    If n = 3 Then
                        ' #e0f3db and #a8ddb5 are entries 1 and 3 of the 9-entry list, and #43a2ca
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#e0f3db"))
                        pal.Add(ColorTranslator.FromHtml("#a8ddb5"))
                        pal.Add(ColorTranslator.FromHtml("#43a2ca"))
                    ElseIf n = 4 Then
                        ' The n = 4 to 7 lists start at #f0f9e8, and n = 8 and above start at
                        ' #f7fcf0. This list ends at #2b8cbe, entry 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#f0f9e8"))
                        pal.Add(ColorTranslator.FromHtml("#bae4bc"))
                        pal.Add(ColorTranslator.FromHtml("#7bccc4"))
                        pal.Add(ColorTranslator.FromHtml("#2b8cbe"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#f0f9e8"))
                        pal.Add(ColorTranslator.FromHtml("#bae4bc"))
                        pal.Add(ColorTranslator.FromHtml("#7bccc4"))
                        pal.Add(ColorTranslator.FromHtml("#43a2ca"))
                        ' #0868ac closes the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#0868ac"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#f0f9e8"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                        pal.Add(ColorTranslator.FromHtml("#a8ddb5"))
                        pal.Add(ColorTranslator.FromHtml("#7bccc4"))
                        pal.Add(ColorTranslator.FromHtml("#43a2ca"))
                        pal.Add(ColorTranslator.FromHtml("#0868ac"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list. From entry 4 on, #4eb3d3,
                        ' #2b8cbe and #08589e take over.
                        pal.Add(ColorTranslator.FromHtml("#f0f9e8"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                        pal.Add(ColorTranslator.FromHtml("#a8ddb5"))
                        pal.Add(ColorTranslator.FromHtml("#7bccc4"))
                        pal.Add(ColorTranslator.FromHtml("#4eb3d3"))
                        pal.Add(ColorTranslator.FromHtml("#2b8cbe"))
                        ' #08589e closes both the n = 7 and n = 8 lists but is not in the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#08589e"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 here equal entries 0 to 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#f7fcf0"))
                        pal.Add(ColorTranslator.FromHtml("#e0f3db"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                        pal.Add(ColorTranslator.FromHtml("#a8ddb5"))
                        pal.Add(ColorTranslator.FromHtml("#7bccc4"))
                        pal.Add(ColorTranslator.FromHtml("#4eb3d3"))
                        pal.Add(ColorTranslator.FromHtml("#2b8cbe"))
                        pal.Add(ColorTranslator.FromHtml("#08589e"))
                    ElseIf n >= 9 Then
                        ' For n = 17, diffNew is 0.0625, half the 0.125 spacing, so even samples
                        ' fall on defined entries and odd ones at t = 0.5. Sample 1 then gives
                        ' 235.5, 247.5 and 229.5 between #f7fcf0 and #e0f3db, and CInt rounds each
                        ' half to the even integer, giving #ecf8e6.
                        pal.Add(ColorTranslator.FromHtml("#f7fcf0"))
                        pal.Add(ColorTranslator.FromHtml("#e0f3db"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                        pal.Add(ColorTranslator.FromHtml("#a8ddb5"))
                        pal.Add(ColorTranslator.FromHtml("#7bccc4"))
                        pal.Add(ColorTranslator.FromHtml("#4eb3d3"))
                        pal.Add(ColorTranslator.FromHtml("#2b8cbe"))
                        pal.Add(ColorTranslator.FromHtml("#0868ac"))
                        ' #084081 is the upper end of segment 7 only, so it affects just the
                        ' samples above 0.875 when n exceeds 9.
                        pal.Add(ColorTranslator.FromHtml("#084081"))
                    End If


                ' Lists exist for n = 3 to 8, and n of 9 or more gets the 9-entry list. As with
                ' the other "seq" names, the n = 3 list is not the first three entries of the n =
                ' 4 list.
                Case "seqBuGn"
                    ' Only one pal.Add sequence runs for a given n, so pal.Count after this Case
                    ' equals n for n = 3 to 9 and stays 9 for larger n.
                    If n = 3 Then
                        ' #e5f5f9 and #99d8c9 are entries 1 and 3 of the 9-entry list, and #2ca25f
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#e5f5f9"))
                        pal.Add(ColorTranslator.FromHtml("#99d8c9"))
                        pal.Add(ColorTranslator.FromHtml("#2ca25f"))
                    ElseIf n = 4 Then
                        ' #edf8fb begins every list from n = 4 to 7. The closing #238b45 is entry
                        ' 6 of the 9-entry list and also entry 6 of the seqGreens 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#edf8fb"))
                        pal.Add(ColorTranslator.FromHtml("#b2e2e2"))
                        pal.Add(ColorTranslator.FromHtml("#66c2a4"))
                        pal.Add(ColorTranslator.FromHtml("#238b45"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#edf8fb"))
                        pal.Add(ColorTranslator.FromHtml("#b2e2e2"))
                        pal.Add(ColorTranslator.FromHtml("#66c2a4"))
                        pal.Add(ColorTranslator.FromHtml("#2ca25f"))
                        ' #006d2c ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#006d2c"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#edf8fb"))
                        pal.Add(ColorTranslator.FromHtml("#ccece6"))
                        pal.Add(ColorTranslator.FromHtml("#99d8c9"))
                        pal.Add(ColorTranslator.FromHtml("#66c2a4"))
                        pal.Add(ColorTranslator.FromHtml("#2ca25f"))
                        pal.Add(ColorTranslator.FromHtml("#006d2c"))
                    ElseIf n = 7 Then
                        ' The first four entries equal the n = 6 list, and #41ae76, #238b45 and
                        ' #005824 replace its last two.
                        pal.Add(ColorTranslator.FromHtml("#edf8fb"))
                        pal.Add(ColorTranslator.FromHtml("#ccece6"))
                        pal.Add(ColorTranslator.FromHtml("#99d8c9"))
                        pal.Add(ColorTranslator.FromHtml("#66c2a4"))
                        pal.Add(ColorTranslator.FromHtml("#41ae76"))
                        pal.Add(ColorTranslator.FromHtml("#238b45"))
                        ' #005824 closes the n = 7 and n = 8 lists and is not in the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#005824"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 match the 9-entry list below.
                        pal.Add(ColorTranslator.FromHtml("#f7fcfd"))
                        pal.Add(ColorTranslator.FromHtml("#e5f5f9"))
                        pal.Add(ColorTranslator.FromHtml("#ccece6"))
                        pal.Add(ColorTranslator.FromHtml("#99d8c9"))
                        pal.Add(ColorTranslator.FromHtml("#66c2a4"))
                        pal.Add(ColorTranslator.FromHtml("#41ae76"))
                        pal.Add(ColorTranslator.FromHtml("#238b45"))
                        pal.Add(ColorTranslator.FromHtml("#005824"))
                    ElseIf n >= 9 Then
                        ' Entries 6 to 8 here, #238b45, #006d2c and #00441b, are the same three
                        ' that end the seqGreens 9-entry list. So for n above 9, samples at or
                        ' above lookUp 0.75 come out the same for both names.
                        pal.Add(ColorTranslator.FromHtml("#f7fcfd"))
                        pal.Add(ColorTranslator.FromHtml("#e5f5f9"))
                        pal.Add(ColorTranslator.FromHtml("#ccece6"))
                        pal.Add(ColorTranslator.FromHtml("#99d8c9"))
                        pal.Add(ColorTranslator.FromHtml("#66c2a4"))
                        pal.Add(ColorTranslator.FromHtml("#41ae76"))
                        pal.Add(ColorTranslator.FromHtml("#238b45"))
                        pal.Add(ColorTranslator.FromHtml("#006d2c"))
                        pal.Add(ColorTranslator.FromHtml("#00441b"))
                    End If

                ' Lists exist for n = 3 to 8, and n of 9 or more gets 9 entries. n below 3 leaves
                ' pal empty, which ends in the error path for n of 1 or 2.
                Case "seqPuBuGn"
                    ' The branch chosen here fixes pal.Count, and the test after the Select
                    ' compares that count with n to choose between returning pal and resampling
                    ' it.
                    If n = 3 Then
                        ' #ece2f0 and #a6bddb are entries 1 and 3 of the 9-entry list, and #1c9099
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#ece2f0"))
                        pal.Add(ColorTranslator.FromHtml("#a6bddb"))
                        pal.Add(ColorTranslator.FromHtml("#1c9099"))
                    ElseIf n = 4 Then
                        ' #f6eff7 begins the lists for n = 4 to 7. #02818a, closing this list,
                        ' recurs in the n = 7 and n = 8 lists and as entry 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#f6eff7"))
                        pal.Add(ColorTranslator.FromHtml("#bdc9e1"))
                        pal.Add(ColorTranslator.FromHtml("#67a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#02818a"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#f6eff7"))
                        pal.Add(ColorTranslator.FromHtml("#bdc9e1"))
                        pal.Add(ColorTranslator.FromHtml("#67a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#1c9099"))
                        ' #016c59 ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#016c59"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#f6eff7"))
                        pal.Add(ColorTranslator.FromHtml("#d0d1e6"))
                        pal.Add(ColorTranslator.FromHtml("#a6bddb"))
                        pal.Add(ColorTranslator.FromHtml("#67a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#1c9099"))
                        pal.Add(ColorTranslator.FromHtml("#016c59"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, then #3690c0, #02818a and
                        ' #016450 follow.
                        pal.Add(ColorTranslator.FromHtml("#f6eff7"))
                        pal.Add(ColorTranslator.FromHtml("#d0d1e6"))
                        pal.Add(ColorTranslator.FromHtml("#a6bddb"))
                        pal.Add(ColorTranslator.FromHtml("#67a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#3690c0"))
                        pal.Add(ColorTranslator.FromHtml("#02818a"))
                        ' #016450 ends both the n = 7 and n = 8 lists but not the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#016450"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 equal entries 0 to 6 of the 9-entry list, and only entry
                        ' 7 differs.
                        pal.Add(ColorTranslator.FromHtml("#fff7fb"))
                        pal.Add(ColorTranslator.FromHtml("#ece2f0"))
                        pal.Add(ColorTranslator.FromHtml("#d0d1e6"))
                        pal.Add(ColorTranslator.FromHtml("#a6bddb"))
                        pal.Add(ColorTranslator.FromHtml("#67a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#3690c0"))
                        pal.Add(ColorTranslator.FromHtml("#02818a"))
                        pal.Add(ColorTranslator.FromHtml("#016450"))
                    ElseIf n >= 9 Then
                        ' This list shares entries 0, 2, 3 and 5 with the seqPuBu 9-entry list
                        ' that follows. So for n of 9 or more, the two names differ in the other
                        ' five positions and in every blend that touches them.
                        pal.Add(ColorTranslator.FromHtml("#fff7fb"))
                        pal.Add(ColorTranslator.FromHtml("#ece2f0"))
                        pal.Add(ColorTranslator.FromHtml("#d0d1e6"))
                        pal.Add(ColorTranslator.FromHtml("#a6bddb"))
                        pal.Add(ColorTranslator.FromHtml("#67a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#3690c0"))
                        pal.Add(ColorTranslator.FromHtml("#02818a"))
                        pal.Add(ColorTranslator.FromHtml("#016c59"))
                        pal.Add(ColorTranslator.FromHtml("#014636"))
                    End If

                ' Lists exist for n = 3 to 8, and the 9-entry list serves every n of 9 or more.
                Case "seqPuBu"
                    ' Each branch appends in a fixed order, so a result that is not resampled
                    ' keeps exactly the order written below.
                    If n = 3 Then
                        ' #ece7f2 and #a6bddb are entries 1 and 3 of the 9-entry list, and #2b8cbe
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#ece7f2"))
                        pal.Add(ColorTranslator.FromHtml("#a6bddb"))
                        pal.Add(ColorTranslator.FromHtml("#2b8cbe"))
                    ElseIf n = 4 Then
                        ' #f1eef6 begins the lists for n = 4 to 7. The closing #0570b0 is entry 6
                        ' of the 9-entry list and entry 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#f1eef6"))
                        pal.Add(ColorTranslator.FromHtml("#bdc9e1"))
                        pal.Add(ColorTranslator.FromHtml("#74a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#0570b0"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#f1eef6"))
                        pal.Add(ColorTranslator.FromHtml("#bdc9e1"))
                        pal.Add(ColorTranslator.FromHtml("#74a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#2b8cbe"))
                        ' #045a8d ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#045a8d"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#f1eef6"))
                        pal.Add(ColorTranslator.FromHtml("#d0d1e6"))
                        pal.Add(ColorTranslator.FromHtml("#a6bddb"))
                        pal.Add(ColorTranslator.FromHtml("#74a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#2b8cbe"))
                        pal.Add(ColorTranslator.FromHtml("#045a8d"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #3690c0, #0570b0 and
                        ' #034e7b follow.
                        pal.Add(ColorTranslator.FromHtml("#f1eef6"))
                        pal.Add(ColorTranslator.FromHtml("#d0d1e6"))
                        pal.Add(ColorTranslator.FromHtml("#a6bddb"))
                        pal.Add(ColorTranslator.FromHtml("#74a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#3690c0"))
                        pal.Add(ColorTranslator.FromHtml("#0570b0"))
                        ' #034e7b closes the n = 7 and n = 8 lists, and the 9-entry list has
                        ' #045a8d and #023858 in its place.
                        pal.Add(ColorTranslator.FromHtml("#034e7b"))
                    ElseIf n = 8 Then
                        ' #fff7fb starts this list and the 9-entry list, as it does for seqPuBuGn
                        ' at n of 8 or more.
                        pal.Add(ColorTranslator.FromHtml("#fff7fb"))
                        pal.Add(ColorTranslator.FromHtml("#ece7f2"))
                        pal.Add(ColorTranslator.FromHtml("#d0d1e6"))
                        pal.Add(ColorTranslator.FromHtml("#a6bddb"))
                        pal.Add(ColorTranslator.FromHtml("#74a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#3690c0"))
                        pal.Add(ColorTranslator.FromHtml("#0570b0"))
                        pal.Add(ColorTranslator.FromHtml("#034e7b"))
                    ElseIf n >= 9 Then
                        ' For n = 10, sample 4 has lookUp 4 / 9 ≈ 0.4444 and falls in segment 3,
                        ' from #a6bddb at 0.375 to #74a9cf at 0.5, with t ≈ 0.5556. Red 166 - 50 ×
                        ' 0.5556 ≈ 138.2, green 189 - 20 × 0.5556 ≈ 177.9 and blue 219 - 12 ×
                        ' 0.5556 ≈ 212.3 give #8ab2d4.
                        pal.Add(ColorTranslator.FromHtml("#fff7fb"))
                        pal.Add(ColorTranslator.FromHtml("#ece7f2"))
                        pal.Add(ColorTranslator.FromHtml("#d0d1e6"))
                        pal.Add(ColorTranslator.FromHtml("#a6bddb"))
                        pal.Add(ColorTranslator.FromHtml("#74a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#3690c0"))
                        pal.Add(ColorTranslator.FromHtml("#0570b0"))
                        pal.Add(ColorTranslator.FromHtml("#045a8d"))
                        pal.Add(ColorTranslator.FromHtml("#023858"))
                    End If

                ' Lists exist for n = 3 to 8 and a 9-entry list for n of 9 or more. Above 9, the
                ' extra classes are blends of these nine.
                Case "seqBuPu"
                    ' Like each "seq" Case, this one is a self-contained If chain that only
                    ' appends to pal and reads nothing else.
                    If n = 3 Then
                        ' #e0ecf4 and #9ebcda are entries 1 and 3 of the 9-entry list, and #8856a7
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#e0ecf4"))
                        pal.Add(ColorTranslator.FromHtml("#9ebcda"))
                        pal.Add(ColorTranslator.FromHtml("#8856a7"))
                    ElseIf n = 4 Then
                        ' #edf8fb begins the lists for n = 4 to 7, as in seqBuGn. The closing
                        ' #88419d is entry 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#edf8fb"))
                        pal.Add(ColorTranslator.FromHtml("#b3cde3"))
                        pal.Add(ColorTranslator.FromHtml("#8c96c6"))
                        pal.Add(ColorTranslator.FromHtml("#88419d"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#edf8fb"))
                        pal.Add(ColorTranslator.FromHtml("#b3cde3"))
                        pal.Add(ColorTranslator.FromHtml("#8c96c6"))
                        pal.Add(ColorTranslator.FromHtml("#8856a7"))
                        ' #810f7c ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#810f7c"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#edf8fb"))
                        pal.Add(ColorTranslator.FromHtml("#bfd3e6"))
                        pal.Add(ColorTranslator.FromHtml("#9ebcda"))
                        pal.Add(ColorTranslator.FromHtml("#8c96c6"))
                        pal.Add(ColorTranslator.FromHtml("#8856a7"))
                        pal.Add(ColorTranslator.FromHtml("#810f7c"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #8c6bb1, #88419d and
                        ' #6e016b follow.
                        pal.Add(ColorTranslator.FromHtml("#edf8fb"))
                        pal.Add(ColorTranslator.FromHtml("#bfd3e6"))
                        pal.Add(ColorTranslator.FromHtml("#9ebcda"))
                        pal.Add(ColorTranslator.FromHtml("#8c96c6"))
                        pal.Add(ColorTranslator.FromHtml("#8c6bb1"))
                        pal.Add(ColorTranslator.FromHtml("#88419d"))
                        ' #6e016b closes both the n = 7 and n = 8 lists and does not occur in the
                        ' 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#6e016b"))
                    ElseIf n = 8 Then
                        ' #f7fcfd opens this list and the 9-entry list, the same first colour
                        ' seqBuGn uses from n = 8 on.
                        pal.Add(ColorTranslator.FromHtml("#f7fcfd"))
                        pal.Add(ColorTranslator.FromHtml("#e0ecf4"))
                        pal.Add(ColorTranslator.FromHtml("#bfd3e6"))
                        pal.Add(ColorTranslator.FromHtml("#9ebcda"))
                        pal.Add(ColorTranslator.FromHtml("#8c96c6"))
                        pal.Add(ColorTranslator.FromHtml("#8c6bb1"))
                        pal.Add(ColorTranslator.FromHtml("#88419d"))
                        pal.Add(ColorTranslator.FromHtml("#6e016b"))
                    ElseIf n >= 9 Then
                        ' For n = 10, sample 1 blends #f7fcfd toward #e0ecf4 with t ≈ 0.8889. 247
                        ' - 23 × 0.8889 ≈ 226.6, 252 - 16 × 0.8889 ≈ 237.8 and 253 - 9 × 0.8889 =
                        ' 245 give #e3eef5.
                        pal.Add(ColorTranslator.FromHtml("#f7fcfd"))
                        pal.Add(ColorTranslator.FromHtml("#e0ecf4"))
                        pal.Add(ColorTranslator.FromHtml("#bfd3e6"))
                        pal.Add(ColorTranslator.FromHtml("#9ebcda"))
                        pal.Add(ColorTranslator.FromHtml("#8c96c6"))
                        pal.Add(ColorTranslator.FromHtml("#8c6bb1"))
                        pal.Add(ColorTranslator.FromHtml("#88419d"))
                        pal.Add(ColorTranslator.FromHtml("#810f7c"))
                        pal.Add(ColorTranslator.FromHtml("#4d004b"))
                    End If
                ' Lists exist for n = 3 to 8, and n of 9 or more gets 9 entries.
                Case "seqRdPu"
                    ' Unlike most "seq" names, the n = 5 to 8 lists here all end on the same
                    ' colour, #7a0177, so only the 9-entry list adds a further last class.
                    If n = 3 Then
                        ' #fde0dd and #fa9fb5 are entries 1 and 3 of the 9-entry list, and #c51b8a
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#fde0dd"))
                        pal.Add(ColorTranslator.FromHtml("#fa9fb5"))
                        pal.Add(ColorTranslator.FromHtml("#c51b8a"))
                    ElseIf n = 4 Then
                        ' #feebe2 begins the lists for n = 4 to 7. The closing #ae017e is entry 6
                        ' of the 9-entry list and also entry 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#feebe2"))
                        pal.Add(ColorTranslator.FromHtml("#fbb4b9"))
                        pal.Add(ColorTranslator.FromHtml("#f768a1"))
                        pal.Add(ColorTranslator.FromHtml("#ae017e"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#feebe2"))
                        pal.Add(ColorTranslator.FromHtml("#fbb4b9"))
                        pal.Add(ColorTranslator.FromHtml("#f768a1"))
                        pal.Add(ColorTranslator.FromHtml("#c51b8a"))
                        ' #7a0177 is entry 7 of the 9-entry list, which places it at 0.875 on the
                        ' axis whenever that list is resampled.
                        pal.Add(ColorTranslator.FromHtml("#7a0177"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#feebe2"))
                        pal.Add(ColorTranslator.FromHtml("#fcc5c0"))
                        pal.Add(ColorTranslator.FromHtml("#fa9fb5"))
                        pal.Add(ColorTranslator.FromHtml("#f768a1"))
                        pal.Add(ColorTranslator.FromHtml("#c51b8a"))
                        pal.Add(ColorTranslator.FromHtml("#7a0177"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #dd3497, #ae017e and
                        ' #7a0177 follow.
                        pal.Add(ColorTranslator.FromHtml("#feebe2"))
                        pal.Add(ColorTranslator.FromHtml("#fcc5c0"))
                        pal.Add(ColorTranslator.FromHtml("#fa9fb5"))
                        pal.Add(ColorTranslator.FromHtml("#f768a1"))
                        pal.Add(ColorTranslator.FromHtml("#dd3497"))
                        pal.Add(ColorTranslator.FromHtml("#ae017e"))
                        pal.Add(ColorTranslator.FromHtml("#7a0177"))
                    ElseIf n = 8 Then
                        ' This list equals the 9-entry list without its final #49006a.
                        pal.Add(ColorTranslator.FromHtml("#fff7f3"))
                        pal.Add(ColorTranslator.FromHtml("#fde0dd"))
                        pal.Add(ColorTranslator.FromHtml("#fcc5c0"))
                        pal.Add(ColorTranslator.FromHtml("#fa9fb5"))
                        pal.Add(ColorTranslator.FromHtml("#f768a1"))
                        pal.Add(ColorTranslator.FromHtml("#dd3497"))
                        pal.Add(ColorTranslator.FromHtml("#ae017e"))
                        pal.Add(ColorTranslator.FromHtml("#7a0177"))
                    ElseIf n >= 9 Then
                        ' For n = 10, sample 8 lies in segment 7 with t ≈ 0.1111, blending #7a0177
                        ' toward #49006a. 122 - 49 × 0.1111 ≈ 116.6, 1 - 0.1111 ≈ 0.9 and 119 - 13
                        ' × 0.1111 ≈ 117.6, which CInt makes #750176.
                        pal.Add(ColorTranslator.FromHtml("#fff7f3"))
                        pal.Add(ColorTranslator.FromHtml("#fde0dd"))
                        pal.Add(ColorTranslator.FromHtml("#fcc5c0"))
                        pal.Add(ColorTranslator.FromHtml("#fa9fb5"))
                        pal.Add(ColorTranslator.FromHtml("#f768a1"))
                        pal.Add(ColorTranslator.FromHtml("#dd3497"))
                        pal.Add(ColorTranslator.FromHtml("#ae017e"))
                        pal.Add(ColorTranslator.FromHtml("#7a0177"))
                        pal.Add(ColorTranslator.FromHtml("#49006a"))
                    End If

                ' Lists exist for n = 3 to 8, and n of 9 or more gets the 9-entry list. n below 3
                ' leaves pal empty.
                Case "seqPuRd"
                    ' No branch here adds fewer than three colours, so any list this Case builds
                    ' has at least three entries, and diff is at most 0.5 when it is resampled.
                    If n = 3 Then
                        ' #e7e1ef and #c994c7 are entries 1 and 3 of the 9-entry list, and #dd1c77
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#e7e1ef"))
                        pal.Add(ColorTranslator.FromHtml("#c994c7"))
                        pal.Add(ColorTranslator.FromHtml("#dd1c77"))
                    ElseIf n = 4 Then
                        ' #f1eef6 begins the lists for n = 4 to 7. The closing #ce1256 is entry 6
                        ' of both the 9-entry list and the n = 8 list.
                        pal.Add(ColorTranslator.FromHtml("#f1eef6"))
                        pal.Add(ColorTranslator.FromHtml("#d7b5d8"))
                        pal.Add(ColorTranslator.FromHtml("#df65b0"))
                        pal.Add(ColorTranslator.FromHtml("#ce1256"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#f1eef6"))
                        pal.Add(ColorTranslator.FromHtml("#d7b5d8"))
                        pal.Add(ColorTranslator.FromHtml("#df65b0"))
                        pal.Add(ColorTranslator.FromHtml("#dd1c77"))
                        ' #980043 ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#980043"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#f1eef6"))
                        pal.Add(ColorTranslator.FromHtml("#d4b9da"))
                        pal.Add(ColorTranslator.FromHtml("#c994c7"))
                        pal.Add(ColorTranslator.FromHtml("#df65b0"))
                        pal.Add(ColorTranslator.FromHtml("#dd1c77"))
                        pal.Add(ColorTranslator.FromHtml("#980043"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #e7298a, #ce1256 and
                        ' #91003f follow.
                        pal.Add(ColorTranslator.FromHtml("#f1eef6"))
                        pal.Add(ColorTranslator.FromHtml("#d4b9da"))
                        pal.Add(ColorTranslator.FromHtml("#c994c7"))
                        pal.Add(ColorTranslator.FromHtml("#df65b0"))
                        pal.Add(ColorTranslator.FromHtml("#e7298a"))
                        pal.Add(ColorTranslator.FromHtml("#ce1256"))
                        ' #91003f closes both the n = 7 and n = 8 lists, while the 9-entry list
                        ' closes with #980043 and #67001f.
                        pal.Add(ColorTranslator.FromHtml("#91003f"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 equal entries 0 to 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#f7f4f9"))
                        pal.Add(ColorTranslator.FromHtml("#e7e1ef"))
                        pal.Add(ColorTranslator.FromHtml("#d4b9da"))
                        pal.Add(ColorTranslator.FromHtml("#c994c7"))
                        pal.Add(ColorTranslator.FromHtml("#df65b0"))
                        pal.Add(ColorTranslator.FromHtml("#e7298a"))
                        pal.Add(ColorTranslator.FromHtml("#ce1256"))
                        pal.Add(ColorTranslator.FromHtml("#91003f"))
                    ElseIf n >= 9 Then
                        ' #67001f, the last entry here, is also the first entry of the divRdBu n =
                        ' 10 and 11-or-more lists.
                        pal.Add(ColorTranslator.FromHtml("#f7f4f9"))
                        pal.Add(ColorTranslator.FromHtml("#e7e1ef"))
                        pal.Add(ColorTranslator.FromHtml("#d4b9da"))
                        pal.Add(ColorTranslator.FromHtml("#c994c7"))
                        pal.Add(ColorTranslator.FromHtml("#df65b0"))
                        pal.Add(ColorTranslator.FromHtml("#e7298a"))
                        pal.Add(ColorTranslator.FromHtml("#ce1256"))
                        pal.Add(ColorTranslator.FromHtml("#980043"))
                        pal.Add(ColorTranslator.FromHtml("#67001f"))
                    End If

                ' Lists exist for n = 3 to 8, and n of 9 or more gets 9 entries.
                Case "seqOrRd"
                    ' The n values are tested as 3 to 8 one by one and 9 or more together, so this
                    ' name has seven distinct lists.
                    If n = 3 Then
                        ' #fee8c8 and #fdbb84 are entries 1 and 3 of the 9-entry list, and #e34a33
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#fee8c8"))
                        pal.Add(ColorTranslator.FromHtml("#fdbb84"))
                        pal.Add(ColorTranslator.FromHtml("#e34a33"))
                    ElseIf n = 4 Then
                        ' #fef0d9 begins the lists for n = 4 to 7. The closing #d7301f is entry 6
                        ' of the 9-entry list and entry 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#fef0d9"))
                        pal.Add(ColorTranslator.FromHtml("#fdcc8a"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#d7301f"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#fef0d9"))
                        pal.Add(ColorTranslator.FromHtml("#fdcc8a"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#e34a33"))
                        ' #b30000 ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#b30000"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#fef0d9"))
                        pal.Add(ColorTranslator.FromHtml("#fdd49e"))
                        pal.Add(ColorTranslator.FromHtml("#fdbb84"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#e34a33"))
                        pal.Add(ColorTranslator.FromHtml("#b30000"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #ef6548, #d7301f and
                        ' #990000 follow.
                        pal.Add(ColorTranslator.FromHtml("#fef0d9"))
                        pal.Add(ColorTranslator.FromHtml("#fdd49e"))
                        pal.Add(ColorTranslator.FromHtml("#fdbb84"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#ef6548"))
                        pal.Add(ColorTranslator.FromHtml("#d7301f"))
                        ' #990000 closes both the n = 7 and n = 8 lists and does not occur in the
                        ' 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#990000"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 match the 9-entry list, and #990000 takes the place of
                        ' its last two.
                        pal.Add(ColorTranslator.FromHtml("#fff7ec"))
                        pal.Add(ColorTranslator.FromHtml("#fee8c8"))
                        pal.Add(ColorTranslator.FromHtml("#fdd49e"))
                        pal.Add(ColorTranslator.FromHtml("#fdbb84"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#ef6548"))
                        pal.Add(ColorTranslator.FromHtml("#d7301f"))
                        pal.Add(ColorTranslator.FromHtml("#990000"))
                    ElseIf n >= 9 Then
                        ' For n = 10, sample 8 falls in segment 7 with t ≈ 0.1111, between #b30000
                        ' and #7f0000. Only red changes, 179 - 52 × 0.1111 ≈ 173.2, which gives
                        ' #ad0000.
                        pal.Add(ColorTranslator.FromHtml("#fff7ec"))
                        pal.Add(ColorTranslator.FromHtml("#fee8c8"))
                        pal.Add(ColorTranslator.FromHtml("#fdd49e"))
                        pal.Add(ColorTranslator.FromHtml("#fdbb84"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#ef6548"))
                        pal.Add(ColorTranslator.FromHtml("#d7301f"))
                        pal.Add(ColorTranslator.FromHtml("#b30000"))
                        pal.Add(ColorTranslator.FromHtml("#7f0000"))
                    End If

                ' Lists exist for n = 3 to 8, and n of 9 or more gets 9 entries. Extra classes
                ' beyond 9 come from resampling.
                Case "seqYlOrRd"
                    ' Every n of 3 or more reaches some branch, so for this name pal is empty only
                    ' when n is below 3.
                    If n = 3 Then
                        ' #ffeda0 and #feb24c are entries 1 and 3 of the 9-entry list, and #f03b20
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#ffeda0"))
                        pal.Add(ColorTranslator.FromHtml("#feb24c"))
                        pal.Add(ColorTranslator.FromHtml("#f03b20"))
                    ElseIf n = 4 Then
                        ' #ffffb2 begins the lists for n = 4 to 7, and n = 8 and above begin at
                        ' #ffffcc. The closing #e31a1c is entry 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#ffffb2"))
                        pal.Add(ColorTranslator.FromHtml("#fecc5c"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#e31a1c"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#ffffb2"))
                        pal.Add(ColorTranslator.FromHtml("#fecc5c"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#f03b20"))
                        ' #bd0026 ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#bd0026"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#ffffb2"))
                        pal.Add(ColorTranslator.FromHtml("#fed976"))
                        pal.Add(ColorTranslator.FromHtml("#feb24c"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#f03b20"))
                        pal.Add(ColorTranslator.FromHtml("#bd0026"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #fc4e2a, #e31a1c and
                        ' #b10026 follow.
                        pal.Add(ColorTranslator.FromHtml("#ffffb2"))
                        pal.Add(ColorTranslator.FromHtml("#fed976"))
                        pal.Add(ColorTranslator.FromHtml("#feb24c"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#fc4e2a"))
                        pal.Add(ColorTranslator.FromHtml("#e31a1c"))
                        ' #b10026 closes both the n = 7 and n = 8 lists, and the 9-entry list has
                        ' #bd0026 and #800026 instead.
                        pal.Add(ColorTranslator.FromHtml("#b10026"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 equal entries 0 to 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#ffeda0"))
                        pal.Add(ColorTranslator.FromHtml("#fed976"))
                        pal.Add(ColorTranslator.FromHtml("#feb24c"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#fc4e2a"))
                        pal.Add(ColorTranslator.FromHtml("#e31a1c"))
                        pal.Add(ColorTranslator.FromHtml("#b10026"))
                    ElseIf n >= 9 Then
                        ' With n = 9 the caller receives the same List object built here. Only n
                        ' above 9 builds a separate palNew.
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#ffeda0"))
                        pal.Add(ColorTranslator.FromHtml("#fed976"))
                        pal.Add(ColorTranslator.FromHtml("#feb24c"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#fc4e2a"))
                        pal.Add(ColorTranslator.FromHtml("#e31a1c"))
                        pal.Add(ColorTranslator.FromHtml("#bd0026"))
                        pal.Add(ColorTranslator.FromHtml("#800026"))
                    End If


                ' Lists exist for n = 3 to 8, and the 9-entry list serves every n of 9 or more.
                Case "seqYlOrBr"
                    ' As in every "seq" Case, the equality tests for 3 to 8 come before the open
                    ' test for 9 or more, and each branch writes out its colours in full instead
                    ' of taking them from another list.
                    If n = 3 Then
                        ' #fff7bc and #fec44f are entries 1 and 3 of the 9-entry list, and #d95f0e
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#fff7bc"))
                        pal.Add(ColorTranslator.FromHtml("#fec44f"))
                        pal.Add(ColorTranslator.FromHtml("#d95f0e"))
                    ElseIf n = 4 Then
                        ' #ffffd4 begins the lists for n = 4 to 7. The closing #cc4c02 is entry 6
                        ' of the 9-entry list and entry 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#ffffd4"))
                        pal.Add(ColorTranslator.FromHtml("#fed98e"))
                        pal.Add(ColorTranslator.FromHtml("#fe9929"))
                        pal.Add(ColorTranslator.FromHtml("#cc4c02"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#ffffd4"))
                        pal.Add(ColorTranslator.FromHtml("#fed98e"))
                        pal.Add(ColorTranslator.FromHtml("#fe9929"))
                        pal.Add(ColorTranslator.FromHtml("#d95f0e"))
                        ' #993404 ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#993404"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#ffffd4"))
                        pal.Add(ColorTranslator.FromHtml("#fee391"))
                        pal.Add(ColorTranslator.FromHtml("#fec44f"))
                        pal.Add(ColorTranslator.FromHtml("#fe9929"))
                        pal.Add(ColorTranslator.FromHtml("#d95f0e"))
                        pal.Add(ColorTranslator.FromHtml("#993404"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #ec7014, #cc4c02 and
                        ' #8c2d04 follow.
                        pal.Add(ColorTranslator.FromHtml("#ffffd4"))
                        pal.Add(ColorTranslator.FromHtml("#fee391"))
                        pal.Add(ColorTranslator.FromHtml("#fec44f"))
                        pal.Add(ColorTranslator.FromHtml("#fe9929"))
                        pal.Add(ColorTranslator.FromHtml("#ec7014"))
                        pal.Add(ColorTranslator.FromHtml("#cc4c02"))
                        ' #8c2d04 closes the n = 7 and n = 8 lists here, and seqOranges ends its n
                        ' = 7 and n = 8 lists with the same colour.
                        pal.Add(ColorTranslator.FromHtml("#8c2d04"))
                    ElseIf n = 8 Then
                        ' #ffffe5 opens this list and the 9-entry list, the same first colour
                        ' seqYlGn uses from n = 8 on.
                        pal.Add(ColorTranslator.FromHtml("#ffffe5"))
                        pal.Add(ColorTranslator.FromHtml("#fff7bc"))
                        pal.Add(ColorTranslator.FromHtml("#fee391"))
                        pal.Add(ColorTranslator.FromHtml("#fec44f"))
                        pal.Add(ColorTranslator.FromHtml("#fe9929"))
                        pal.Add(ColorTranslator.FromHtml("#ec7014"))
                        pal.Add(ColorTranslator.FromHtml("#cc4c02"))
                        pal.Add(ColorTranslator.FromHtml("#8c2d04"))
                    ElseIf n >= 9 Then
                        ' For n = 10, sample 4 at 4 / 9 ≈ 0.4444 falls in segment 3, from #fec44f
                        ' to #fe9929, with t ≈ 0.5556. Red stays 254, green 196 - 43 × 0.5556 ≈
                        ' 172.1 and blue 79 - 38 × 0.5556 ≈ 57.9, giving #feac3a.
                        pal.Add(ColorTranslator.FromHtml("#ffffe5"))
                        pal.Add(ColorTranslator.FromHtml("#fff7bc"))
                        pal.Add(ColorTranslator.FromHtml("#fee391"))
                        pal.Add(ColorTranslator.FromHtml("#fec44f"))
                        pal.Add(ColorTranslator.FromHtml("#fe9929"))
                        pal.Add(ColorTranslator.FromHtml("#ec7014"))
                        pal.Add(ColorTranslator.FromHtml("#cc4c02"))
                        pal.Add(ColorTranslator.FromHtml("#993404"))
                        pal.Add(ColorTranslator.FromHtml("#662506"))
                    End If

                ' Lists exist for n = 3 to 8, and n of 9 or more gets 9 entries.
                Case "seqPurples"
                    ' A name reaches a Case only if it matches a label exactly, as each Tag set on
                    ' the tree items in InitializeComponent does.
                    If n = 3 Then
                        ' #efedf5 and #bcbddc are entries 1 and 3 of the 9-entry list, and #756bb1
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#efedf5"))
                        pal.Add(ColorTranslator.FromHtml("#bcbddc"))
                        pal.Add(ColorTranslator.FromHtml("#756bb1"))
                    ElseIf n = 4 Then
                        ' #f2f0f7 begins the lists for n = 4 to 7. The closing #6a51a3 is entry 6
                        ' of the 9-entry list and entry 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#f2f0f7"))
                        pal.Add(ColorTranslator.FromHtml("#cbc9e2"))
                        pal.Add(ColorTranslator.FromHtml("#9e9ac8"))
                        pal.Add(ColorTranslator.FromHtml("#6a51a3"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#f2f0f7"))
                        pal.Add(ColorTranslator.FromHtml("#cbc9e2"))
                        pal.Add(ColorTranslator.FromHtml("#9e9ac8"))
                        pal.Add(ColorTranslator.FromHtml("#756bb1"))
                        ' #54278f ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#54278f"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#f2f0f7"))
                        pal.Add(ColorTranslator.FromHtml("#dadaeb"))
                        pal.Add(ColorTranslator.FromHtml("#bcbddc"))
                        pal.Add(ColorTranslator.FromHtml("#9e9ac8"))
                        pal.Add(ColorTranslator.FromHtml("#756bb1"))
                        pal.Add(ColorTranslator.FromHtml("#54278f"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #807dba, #6a51a3 and
                        ' #4a1486 follow.
                        pal.Add(ColorTranslator.FromHtml("#f2f0f7"))
                        pal.Add(ColorTranslator.FromHtml("#dadaeb"))
                        pal.Add(ColorTranslator.FromHtml("#bcbddc"))
                        pal.Add(ColorTranslator.FromHtml("#9e9ac8"))
                        pal.Add(ColorTranslator.FromHtml("#807dba"))
                        pal.Add(ColorTranslator.FromHtml("#6a51a3"))
                        ' #4a1486 closes both the n = 7 and n = 8 lists and does not occur in the
                        ' 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#4a1486"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 equal entries 0 to 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#fcfbfd"))
                        pal.Add(ColorTranslator.FromHtml("#efedf5"))
                        pal.Add(ColorTranslator.FromHtml("#dadaeb"))
                        pal.Add(ColorTranslator.FromHtml("#bcbddc"))
                        pal.Add(ColorTranslator.FromHtml("#9e9ac8"))
                        pal.Add(ColorTranslator.FromHtml("#807dba"))
                        pal.Add(ColorTranslator.FromHtml("#6a51a3"))
                        pal.Add(ColorTranslator.FromHtml("#4a1486"))
                    ElseIf n >= 9 Then
                        ' For n of 10 or more, the first sample is #fcfbfd and the last is
                        ' #3f007d, and every sample between them is a blend of two adjacent
                        ' entries of this list.
                        pal.Add(ColorTranslator.FromHtml("#fcfbfd"))
                        pal.Add(ColorTranslator.FromHtml("#efedf5"))
                        pal.Add(ColorTranslator.FromHtml("#dadaeb"))
                        pal.Add(ColorTranslator.FromHtml("#bcbddc"))
                        pal.Add(ColorTranslator.FromHtml("#9e9ac8"))
                        pal.Add(ColorTranslator.FromHtml("#807dba"))
                        pal.Add(ColorTranslator.FromHtml("#6a51a3"))
                        pal.Add(ColorTranslator.FromHtml("#54278f"))
                        pal.Add(ColorTranslator.FromHtml("#3f007d"))
                    End If

                ' Lists exist for n = 3 to 8, and n of 9 or more gets 9 entries. For n = 12, for
                ' example, the nine are spaced 0.125 apart and sampled every 1 / 12.
                Case "seqBlues"
                    If n = 3 Then
                        ' #deebf7 and #9ecae1 are entries 1 and 3 of the 9-entry list, and #3182bd
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#deebf7"))
                        pal.Add(ColorTranslator.FromHtml("#9ecae1"))
                        pal.Add(ColorTranslator.FromHtml("#3182bd"))
                    ElseIf n = 4 Then
                        ' #eff3ff begins the lists for n = 4 to 7. The closing #2171b5 is entry 6
                        ' of the 9-entry list and entry 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#eff3ff"))
                        pal.Add(ColorTranslator.FromHtml("#bdd7e7"))
                        pal.Add(ColorTranslator.FromHtml("#6baed6"))
                        pal.Add(ColorTranslator.FromHtml("#2171b5"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#eff3ff"))
                        pal.Add(ColorTranslator.FromHtml("#bdd7e7"))
                        pal.Add(ColorTranslator.FromHtml("#6baed6"))
                        pal.Add(ColorTranslator.FromHtml("#3182bd"))
                        ' #08519c ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#08519c"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#eff3ff"))
                        pal.Add(ColorTranslator.FromHtml("#c6dbef"))
                        pal.Add(ColorTranslator.FromHtml("#9ecae1"))
                        pal.Add(ColorTranslator.FromHtml("#6baed6"))
                        pal.Add(ColorTranslator.FromHtml("#3182bd"))
                        pal.Add(ColorTranslator.FromHtml("#08519c"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #4292c6, #2171b5 and
                        ' #084594 follow.
                        pal.Add(ColorTranslator.FromHtml("#eff3ff"))
                        pal.Add(ColorTranslator.FromHtml("#c6dbef"))
                        pal.Add(ColorTranslator.FromHtml("#9ecae1"))
                        pal.Add(ColorTranslator.FromHtml("#6baed6"))
                        pal.Add(ColorTranslator.FromHtml("#4292c6"))
                        pal.Add(ColorTranslator.FromHtml("#2171b5"))
                        ' #084594 closes both the n = 7 and n = 8 lists and does not occur in the
                        ' 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#084594"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 equal entries 0 to 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#f7fbff"))
                        pal.Add(ColorTranslator.FromHtml("#deebf7"))
                        pal.Add(ColorTranslator.FromHtml("#c6dbef"))
                        pal.Add(ColorTranslator.FromHtml("#9ecae1"))
                        pal.Add(ColorTranslator.FromHtml("#6baed6"))
                        pal.Add(ColorTranslator.FromHtml("#4292c6"))
                        pal.Add(ColorTranslator.FromHtml("#2171b5"))
                        pal.Add(ColorTranslator.FromHtml("#084594"))
                    ElseIf n >= 9 Then
                        ' For n = 12, sample 1 at 1 / 12 ≈ 0.0833 lies in segment 0 with t ≈
                        ' 0.6667. 247 - 25 × 0.6667 ≈ 230.3, 251 - 16 × 0.6667 ≈ 240.3 and 255 - 8
                        ' × 0.6667 ≈ 249.7 give #e6f0fa.
                        pal.Add(ColorTranslator.FromHtml("#f7fbff"))
                        pal.Add(ColorTranslator.FromHtml("#deebf7"))
                        pal.Add(ColorTranslator.FromHtml("#c6dbef"))
                        pal.Add(ColorTranslator.FromHtml("#9ecae1"))
                        pal.Add(ColorTranslator.FromHtml("#6baed6"))
                        pal.Add(ColorTranslator.FromHtml("#4292c6"))
                        pal.Add(ColorTranslator.FromHtml("#2171b5"))
                        pal.Add(ColorTranslator.FromHtml("#08519c"))
                        pal.Add(ColorTranslator.FromHtml("#08306b"))
                    End If

                ' Lists exist for n = 3 to 8, and n of 9 or more gets 9 entries.
                Case "seqGreens"
                    If n = 3 Then
                        ' #e5f5e0 and #a1d99b are entries 1 and 3 of the 9-entry list. #31a354
                        ' also ends the seqYlGn n = 3 list, and here it appears again only for n =
                        ' 5 and n = 6.
                        pal.Add(ColorTranslator.FromHtml("#e5f5e0"))
                        pal.Add(ColorTranslator.FromHtml("#a1d99b"))
                        pal.Add(ColorTranslator.FromHtml("#31a354"))
                    ElseIf n = 4 Then
                        ' #edf8e9 begins the lists for n = 4 to 7, and the closing #238b45 is
                        ' entry 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#edf8e9"))
                        pal.Add(ColorTranslator.FromHtml("#bae4b3"))
                        pal.Add(ColorTranslator.FromHtml("#74c476"))
                        pal.Add(ColorTranslator.FromHtml("#238b45"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#edf8e9"))
                        pal.Add(ColorTranslator.FromHtml("#bae4b3"))
                        pal.Add(ColorTranslator.FromHtml("#74c476"))
                        pal.Add(ColorTranslator.FromHtml("#31a354"))
                        ' #006d2c ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#006d2c"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#edf8e9"))
                        pal.Add(ColorTranslator.FromHtml("#c7e9c0"))
                        pal.Add(ColorTranslator.FromHtml("#a1d99b"))
                        pal.Add(ColorTranslator.FromHtml("#74c476"))
                        pal.Add(ColorTranslator.FromHtml("#31a354"))
                        pal.Add(ColorTranslator.FromHtml("#006d2c"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #41ab5d, #238b45 and
                        ' #005a32 follow.
                        pal.Add(ColorTranslator.FromHtml("#edf8e9"))
                        pal.Add(ColorTranslator.FromHtml("#c7e9c0"))
                        pal.Add(ColorTranslator.FromHtml("#a1d99b"))
                        pal.Add(ColorTranslator.FromHtml("#74c476"))
                        pal.Add(ColorTranslator.FromHtml("#41ab5d"))
                        pal.Add(ColorTranslator.FromHtml("#238b45"))
                        ' #005a32 closes the n = 7 and n = 8 lists here, as it does for seqYlGn.
                        pal.Add(ColorTranslator.FromHtml("#005a32"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 equal entries 0 to 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#f7fcf5"))
                        pal.Add(ColorTranslator.FromHtml("#e5f5e0"))
                        pal.Add(ColorTranslator.FromHtml("#c7e9c0"))
                        pal.Add(ColorTranslator.FromHtml("#a1d99b"))
                        pal.Add(ColorTranslator.FromHtml("#74c476"))
                        pal.Add(ColorTranslator.FromHtml("#41ab5d"))
                        pal.Add(ColorTranslator.FromHtml("#238b45"))
                        pal.Add(ColorTranslator.FromHtml("#005a32"))
                    ElseIf n >= 9 Then
                        ' Entries 6 to 8 below equal the last three of the seqBuGn 9-entry list,
                        ' so from lookUp 0.75 up both names produce the same samples for a given n
                        ' above 9.
                        pal.Add(ColorTranslator.FromHtml("#f7fcf5"))
                        pal.Add(ColorTranslator.FromHtml("#e5f5e0"))
                        pal.Add(ColorTranslator.FromHtml("#c7e9c0"))
                        pal.Add(ColorTranslator.FromHtml("#a1d99b"))
                        pal.Add(ColorTranslator.FromHtml("#74c476"))
                        pal.Add(ColorTranslator.FromHtml("#41ab5d"))
                        pal.Add(ColorTranslator.FromHtml("#238b45"))
                        pal.Add(ColorTranslator.FromHtml("#006d2c"))
                        pal.Add(ColorTranslator.FromHtml("#00441b"))
                    End If

                ' Lists exist for n = 3 to 8, and n of 9 or more gets the 9-entry list.
                Case "seqOranges"
                    If n = 3 Then
                        ' #fee6ce and #fdae6b are entries 1 and 3 of the 9-entry list, and #e6550d
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#fee6ce"))
                        pal.Add(ColorTranslator.FromHtml("#fdae6b"))
                        pal.Add(ColorTranslator.FromHtml("#e6550d"))
                    ElseIf n = 4 Then
                        ' #feedde begins the lists for n = 4 to 7. #fd8d3c, this list's third
                        ' entry, stays in every longer list of this name.
                        pal.Add(ColorTranslator.FromHtml("#feedde"))
                        pal.Add(ColorTranslator.FromHtml("#fdbe85"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#d94701"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#feedde"))
                        pal.Add(ColorTranslator.FromHtml("#fdbe85"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#e6550d"))
                        ' #a63603 ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#a63603"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#feedde"))
                        pal.Add(ColorTranslator.FromHtml("#fdd0a2"))
                        pal.Add(ColorTranslator.FromHtml("#fdae6b"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#e6550d"))
                        pal.Add(ColorTranslator.FromHtml("#a63603"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #f16913, #d94801 and
                        ' #8c2d04 follow.
                        pal.Add(ColorTranslator.FromHtml("#feedde"))
                        pal.Add(ColorTranslator.FromHtml("#fdd0a2"))
                        pal.Add(ColorTranslator.FromHtml("#fdae6b"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#f16913"))
                        pal.Add(ColorTranslator.FromHtml("#d94801"))
                        ' #8c2d04 closes both the n = 7 and n = 8 lists, the same colour that ends
                        ' those lists for seqYlOrBr.
                        pal.Add(ColorTranslator.FromHtml("#8c2d04"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 equal entries 0 to 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#fff5eb"))
                        pal.Add(ColorTranslator.FromHtml("#fee6ce"))
                        pal.Add(ColorTranslator.FromHtml("#fdd0a2"))
                        pal.Add(ColorTranslator.FromHtml("#fdae6b"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#f16913"))
                        pal.Add(ColorTranslator.FromHtml("#d94801"))
                        pal.Add(ColorTranslator.FromHtml("#8c2d04"))
                    ElseIf n >= 9 Then
                        ' For n = 10, sample 1 blends #fff5eb toward #fee6ce with t ≈ 0.8889. 255
                        ' - 0.8889 ≈ 254.1, 245 - 15 × 0.8889 ≈ 231.7 and 235 - 29 × 0.8889 ≈
                        ' 209.2 give #fee8d1.
                        pal.Add(ColorTranslator.FromHtml("#fff5eb"))
                        pal.Add(ColorTranslator.FromHtml("#fee6ce"))
                        pal.Add(ColorTranslator.FromHtml("#fdd0a2"))
                        pal.Add(ColorTranslator.FromHtml("#fdae6b"))
                        pal.Add(ColorTranslator.FromHtml("#fd8d3c"))
                        pal.Add(ColorTranslator.FromHtml("#f16913"))
                        pal.Add(ColorTranslator.FromHtml("#d94801"))
                        pal.Add(ColorTranslator.FromHtml("#a63603"))
                        pal.Add(ColorTranslator.FromHtml("#7f2704"))
                    End If

                ' Lists exist for n = 3 to 8, and n of 9 or more gets 9 entries.
                Case "seqReds"
                    If n = 3 Then
                        ' #fee0d2 and #fc9272 are entries 1 and 3 of the 9-entry list, and #de2d26
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#fee0d2"))
                        pal.Add(ColorTranslator.FromHtml("#fc9272"))
                        pal.Add(ColorTranslator.FromHtml("#de2d26"))
                    ElseIf n = 4 Then
                        ' #fee5d9 begins the lists for n = 4 to 7. The closing #cb181d is entry 6
                        ' of the 9-entry list and entry 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#fee5d9"))
                        pal.Add(ColorTranslator.FromHtml("#fcae91"))
                        pal.Add(ColorTranslator.FromHtml("#fb6a4a"))
                        pal.Add(ColorTranslator.FromHtml("#cb181d"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#fee5d9"))
                        pal.Add(ColorTranslator.FromHtml("#fcae91"))
                        pal.Add(ColorTranslator.FromHtml("#fb6a4a"))
                        pal.Add(ColorTranslator.FromHtml("#de2d26"))
                        ' #a50f15 ends the n = 5 and n = 6 lists and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#a50f15"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#fee5d9"))
                        pal.Add(ColorTranslator.FromHtml("#fcbba1"))
                        pal.Add(ColorTranslator.FromHtml("#fc9272"))
                        pal.Add(ColorTranslator.FromHtml("#fb6a4a"))
                        pal.Add(ColorTranslator.FromHtml("#de2d26"))
                        pal.Add(ColorTranslator.FromHtml("#a50f15"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #ef3b2c, #cb181d and
                        ' #99000d follow.
                        pal.Add(ColorTranslator.FromHtml("#fee5d9"))
                        pal.Add(ColorTranslator.FromHtml("#fcbba1"))
                        pal.Add(ColorTranslator.FromHtml("#fc9272"))
                        pal.Add(ColorTranslator.FromHtml("#fb6a4a"))
                        pal.Add(ColorTranslator.FromHtml("#ef3b2c"))
                        pal.Add(ColorTranslator.FromHtml("#cb181d"))
                        ' #99000d closes both the n = 7 and n = 8 lists and does not occur in the
                        ' 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#99000d"))
                    ElseIf n = 8 Then
                        ' Entries 0 to 6 equal entries 0 to 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#fff5f0"))
                        pal.Add(ColorTranslator.FromHtml("#fee0d2"))
                        pal.Add(ColorTranslator.FromHtml("#fcbba1"))
                        pal.Add(ColorTranslator.FromHtml("#fc9272"))
                        pal.Add(ColorTranslator.FromHtml("#fb6a4a"))
                        pal.Add(ColorTranslator.FromHtml("#ef3b2c"))
                        pal.Add(ColorTranslator.FromHtml("#cb181d"))
                        pal.Add(ColorTranslator.FromHtml("#99000d"))
                    ElseIf n >= 9 Then
                        ' For n = 10, sample 8 blends #a50f15 toward #67000d with t ≈ 0.1111. 165
                        ' - 62 × 0.1111 ≈ 158.1, 15 - 2 × 0.8333 ≈ 13.3 and 21 - 8 × 0.1111 ≈ 20.1
                        ' give #9e0d14.
                        pal.Add(ColorTranslator.FromHtml("#fff5f0"))
                        pal.Add(ColorTranslator.FromHtml("#fee0d2"))
                        pal.Add(ColorTranslator.FromHtml("#fcbba1"))
                        pal.Add(ColorTranslator.FromHtml("#fc9272"))
                        pal.Add(ColorTranslator.FromHtml("#fb6a4a"))
                        pal.Add(ColorTranslator.FromHtml("#ef3b2c"))
                        pal.Add(ColorTranslator.FromHtml("#cb181d"))
                        pal.Add(ColorTranslator.FromHtml("#a50f15"))
                        pal.Add(ColorTranslator.FromHtml("#67000d"))
                    End If

                ' Lists exist for n = 3 to 8, and n of 9 or more gets 9 entries. The 8- and
                ' 9-entry lists start at #ffffff, and the 9-entry list ends at #000000.
                Case "seqGreys"
                    ' Every entry here has equal red, green and blue, so any blend of two entries
                    ' also has equal channels, and a resampled result stays grey.
                    If n = 3 Then
                        ' #f0f0f0 and #bdbdbd are entries 1 and 3 of the 9-entry list, and #636363
                        ' appears only here and in the n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#f0f0f0"))
                        pal.Add(ColorTranslator.FromHtml("#bdbdbd"))
                        pal.Add(ColorTranslator.FromHtml("#636363"))
                    ElseIf n = 4 Then
                        ' #f7f7f7 begins the lists for n = 4 to 7, and the closing #525252 is
                        ' entry 6 of the 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#cccccc"))
                        pal.Add(ColorTranslator.FromHtml("#969696"))
                        pal.Add(ColorTranslator.FromHtml("#525252"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#cccccc"))
                        pal.Add(ColorTranslator.FromHtml("#969696"))
                        pal.Add(ColorTranslator.FromHtml("#636363"))
                        ' #252525 ends every list from n = 5 to 8 and is entry 7 of the 9-entry
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#252525"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#d9d9d9"))
                        pal.Add(ColorTranslator.FromHtml("#bdbdbd"))
                        pal.Add(ColorTranslator.FromHtml("#969696"))
                        pal.Add(ColorTranslator.FromHtml("#636363"))
                        pal.Add(ColorTranslator.FromHtml("#252525"))
                    ElseIf n = 7 Then
                        ' The first four entries repeat the n = 6 list, and #737373, #525252 and
                        ' #252525 follow.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#d9d9d9"))
                        pal.Add(ColorTranslator.FromHtml("#bdbdbd"))
                        pal.Add(ColorTranslator.FromHtml("#969696"))
                        pal.Add(ColorTranslator.FromHtml("#737373"))
                        pal.Add(ColorTranslator.FromHtml("#525252"))
                        pal.Add(ColorTranslator.FromHtml("#252525"))
                    ElseIf n = 8 Then
                        ' This list equals the 9-entry list without its final #000000.
                        pal.Add(ColorTranslator.FromHtml("#ffffff"))
                        pal.Add(ColorTranslator.FromHtml("#f0f0f0"))
                        pal.Add(ColorTranslator.FromHtml("#d9d9d9"))
                        pal.Add(ColorTranslator.FromHtml("#bdbdbd"))
                        pal.Add(ColorTranslator.FromHtml("#969696"))
                        pal.Add(ColorTranslator.FromHtml("#737373"))
                        pal.Add(ColorTranslator.FromHtml("#525252"))
                        pal.Add(ColorTranslator.FromHtml("#252525"))
                    ElseIf n >= 9 Then
                        ' For n = 10, sample 1 blends #ffffff toward #f0f0f0 with t ≈ 0.8889, and
                        ' 255 - 15 × 0.8889 ≈ 241.7 gives #f2f2f2. Sample 8 blends #252525 toward
                        ' #000000, and 37 - 37 × 0.1111 ≈ 32.9 gives #212121.
                        pal.Add(ColorTranslator.FromHtml("#ffffff"))
                        pal.Add(ColorTranslator.FromHtml("#f0f0f0"))
                        pal.Add(ColorTranslator.FromHtml("#d9d9d9"))
                        pal.Add(ColorTranslator.FromHtml("#bdbdbd"))
                        pal.Add(ColorTranslator.FromHtml("#969696"))
                        pal.Add(ColorTranslator.FromHtml("#737373"))
                        pal.Add(ColorTranslator.FromHtml("#525252"))
                        pal.Add(ColorTranslator.FromHtml("#252525"))
                        pal.Add(ColorTranslator.FromHtml("#000000"))
                    End If


                    '----------------
                    'Diverging
                    '----------------

                Case "divPuOr"
                    ' "div" names: lists are stored for n = 3 to 10, and an 11-entry list serves
                    ' every n of 11 or more. Each odd-n list holds the middle entry (#f7f7f7 here)
                    ' at index (n - 1) / 2, for example index 2 of 5. Each even-n list is the next
                    ' odd-n list with that middle entry removed. The n = 10 list is likewise the
                    ' 11-entry list without its middle. n below 3 leaves pal empty.
                    If n = 3 Then
                        ' #f1a340 and #998ec3 return as entries 1 and 4 of the n = 6 list and
                        ' entries 1 and 5 of the n = 7 list, so the n = 3 colours are not the
                        ' outermost entries of any longer list.
                        pal.Add(ColorTranslator.FromHtml("#f1a340"))
                        ' In this 3-entry list the middle sits at index 1, which is (3 - 1) / 2.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#998ec3"))
                    ElseIf n = 4 Then
                        ' #e66101 and #5e3c99 are the ends only for n = 4 and 5. n = 6 to 9 end at
                        ' #b35806 and #542788, and n of 10 or more at #7f3b08 and #2d004b.
                        pal.Add(ColorTranslator.FromHtml("#e66101"))
                        pal.Add(ColorTranslator.FromHtml("#fdb863"))
                        pal.Add(ColorTranslator.FromHtml("#b2abd2"))
                        pal.Add(ColorTranslator.FromHtml("#5e3c99"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#e66101"))
                        pal.Add(ColorTranslator.FromHtml("#fdb863"))
                        ' Index 2 of 5. When n = 5 the count matches, so this middle colour
                        ' reaches the caller unchanged.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#b2abd2"))
                        pal.Add(ColorTranslator.FromHtml("#5e3c99"))
                    ElseIf n = 6 Then
                        ' #b35806 and #542788 bound the lists for n = 6 to 9 and are the second
                        ' and second-to-last entries of the n = 10 and 11-entry lists.
                        pal.Add(ColorTranslator.FromHtml("#b35806"))
                        pal.Add(ColorTranslator.FromHtml("#f1a340"))
                        pal.Add(ColorTranslator.FromHtml("#fee0b6"))
                        pal.Add(ColorTranslator.FromHtml("#d8daeb"))
                        pal.Add(ColorTranslator.FromHtml("#998ec3"))
                        pal.Add(ColorTranslator.FromHtml("#542788"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#b35806"))
                        pal.Add(ColorTranslator.FromHtml("#f1a340"))
                        pal.Add(ColorTranslator.FromHtml("#fee0b6"))
                        ' Index 3 of 7. #fee0b6 and #d8daeb sit on either side of the centre in
                        ' every list from n = 6 to 11.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#d8daeb"))
                        pal.Add(ColorTranslator.FromHtml("#998ec3"))
                        pal.Add(ColorTranslator.FromHtml("#542788"))
                    ElseIf n = 8 Then
                        ' Against n = 6, this list inserts #e08214 and #fdb863 on one side and
                        ' #b2abd2 and #8073ac on the other, and drops #f1a340 and #998ec3.
                        pal.Add(ColorTranslator.FromHtml("#b35806"))
                        pal.Add(ColorTranslator.FromHtml("#e08214"))
                        pal.Add(ColorTranslator.FromHtml("#fdb863"))
                        pal.Add(ColorTranslator.FromHtml("#fee0b6"))
                        pal.Add(ColorTranslator.FromHtml("#d8daeb"))
                        pal.Add(ColorTranslator.FromHtml("#b2abd2"))
                        pal.Add(ColorTranslator.FromHtml("#8073ac"))
                        pal.Add(ColorTranslator.FromHtml("#542788"))
                    ElseIf n = 9 Then
                        pal.Add(ColorTranslator.FromHtml("#b35806"))
                        pal.Add(ColorTranslator.FromHtml("#e08214"))
                        pal.Add(ColorTranslator.FromHtml("#fdb863"))
                        pal.Add(ColorTranslator.FromHtml("#fee0b6"))
                        ' Index 4 of 9, so with n = 9 the fifth class gets the middle colour.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#d8daeb"))
                        pal.Add(ColorTranslator.FromHtml("#b2abd2"))
                        pal.Add(ColorTranslator.FromHtml("#8073ac"))
                        pal.Add(ColorTranslator.FromHtml("#542788"))
                    ElseIf n = 10 Then
                        ' #7f3b08 and #2d004b appear only in the n = 10 and 11-or-more lists, as
                        ' their outermost entries.
                        pal.Add(ColorTranslator.FromHtml("#7f3b08"))
                        pal.Add(ColorTranslator.FromHtml("#b35806"))
                        pal.Add(ColorTranslator.FromHtml("#e08214"))
                        pal.Add(ColorTranslator.FromHtml("#fdb863"))
                        pal.Add(ColorTranslator.FromHtml("#fee0b6"))
                        pal.Add(ColorTranslator.FromHtml("#d8daeb"))
                        pal.Add(ColorTranslator.FromHtml("#b2abd2"))
                        pal.Add(ColorTranslator.FromHtml("#8073ac"))
                        pal.Add(ColorTranslator.FromHtml("#542788"))
                        pal.Add(ColorTranslator.FromHtml("#2d004b"))
                    ElseIf n >= 11 Then
                        ' n = 11 returns this list as is. For larger n, diff is 0.1 and the middle
                        ' entry sits at 5 × 0.1 = 0.5. Only odd n puts a sample there, at i = (n -
                        ' 1) / 2; for even n the two central samples are blends on either side of
                        ' it.
                        pal.Add(ColorTranslator.FromHtml("#7f3b08"))
                        pal.Add(ColorTranslator.FromHtml("#b35806"))
                        pal.Add(ColorTranslator.FromHtml("#e08214"))
                        pal.Add(ColorTranslator.FromHtml("#fdb863"))
                        pal.Add(ColorTranslator.FromHtml("#fee0b6"))
                        ' For n = 12, sample 5 lies at 5 / 11 ≈ 0.4545 in segment 4 with t ≈
                        ' 0.545, blending #fee0b6 toward this entry. 254 - 7 × 0.545 ≈ 250.2, 224
                        ' + 23 × 0.545 ≈ 236.5 and 182 + 65 × 0.545 ≈ 217.5 give #faedd9.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#d8daeb"))
                        pal.Add(ColorTranslator.FromHtml("#b2abd2"))
                        pal.Add(ColorTranslator.FromHtml("#8073ac"))
                        pal.Add(ColorTranslator.FromHtml("#542788"))
                        ' For n beyond 11, every sample above lookUp 0.9 blends #542788 toward
                        ' this entry.
                        pal.Add(ColorTranslator.FromHtml("#2d004b"))
                    End If

                ' This follows the divPuOr pattern, with #f5f5f5 as the middle entry present only
                ' for odd n. Lists exist for n = 3 to 10, and there are 11 entries for n of 11 or
                ' more.
                Case "divBrBG"
                    ' Each "div" Case tests n = 3 to 10 one by one and then n >= 11, so pal.Count
                    ' is n for n = 3 to 11 and 11 beyond that.
                    If n = 3 Then
                        ' #d8b365 and #5ab4ac return as entries 1 and 4 of the n = 6 list and
                        ' entries 1 and 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#d8b365"))
                        pal.Add(ColorTranslator.FromHtml("#f5f5f5"))
                        pal.Add(ColorTranslator.FromHtml("#5ab4ac"))
                    ElseIf n = 4 Then
                        ' #a6611a and #018571 are the ends only for n = 4 and 5. n = 6 to 9 end at
                        ' #8c510a and #01665e, and n of 10 or more at #543005 and #003c30.
                        pal.Add(ColorTranslator.FromHtml("#a6611a"))
                        pal.Add(ColorTranslator.FromHtml("#dfc27d"))
                        pal.Add(ColorTranslator.FromHtml("#80cdc1"))
                        pal.Add(ColorTranslator.FromHtml("#018571"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#a6611a"))
                        pal.Add(ColorTranslator.FromHtml("#dfc27d"))
                        ' Index 2 of 5, the middle for n = 5.
                        pal.Add(ColorTranslator.FromHtml("#f5f5f5"))
                        pal.Add(ColorTranslator.FromHtml("#80cdc1"))
                        pal.Add(ColorTranslator.FromHtml("#018571"))
                    ElseIf n = 6 Then
                        ' #8c510a and #01665e bound the lists for n = 6 to 9 and are the second
                        ' and second-to-last entries of the n = 10 and 11-entry lists.
                        pal.Add(ColorTranslator.FromHtml("#8c510a"))
                        pal.Add(ColorTranslator.FromHtml("#d8b365"))
                        pal.Add(ColorTranslator.FromHtml("#f6e8c3"))
                        pal.Add(ColorTranslator.FromHtml("#c7eae5"))
                        pal.Add(ColorTranslator.FromHtml("#5ab4ac"))
                        pal.Add(ColorTranslator.FromHtml("#01665e"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#8c510a"))
                        pal.Add(ColorTranslator.FromHtml("#d8b365"))
                        pal.Add(ColorTranslator.FromHtml("#f6e8c3"))
                        ' Index 3 of 7. #f6e8c3 and #c7eae5 sit on either side of the centre in
                        ' every list from n = 6 to 11.
                        pal.Add(ColorTranslator.FromHtml("#f5f5f5"))
                        pal.Add(ColorTranslator.FromHtml("#c7eae5"))
                        pal.Add(ColorTranslator.FromHtml("#5ab4ac"))
                        pal.Add(ColorTranslator.FromHtml("#01665e"))
                    ElseIf n = 8 Then
                        ' Against n = 6, this list inserts #bf812d and #dfc27d on one side and
                        ' #80cdc1 and #35978f on the other, and drops #d8b365 and #5ab4ac.
                        pal.Add(ColorTranslator.FromHtml("#8c510a"))
                        pal.Add(ColorTranslator.FromHtml("#bf812d"))
                        pal.Add(ColorTranslator.FromHtml("#dfc27d"))
                        pal.Add(ColorTranslator.FromHtml("#f6e8c3"))
                        pal.Add(ColorTranslator.FromHtml("#c7eae5"))
                        pal.Add(ColorTranslator.FromHtml("#80cdc1"))
                        pal.Add(ColorTranslator.FromHtml("#35978f"))
                        pal.Add(ColorTranslator.FromHtml("#01665e"))
                    ElseIf n = 9 Then
                        pal.Add(ColorTranslator.FromHtml("#8c510a"))
                        pal.Add(ColorTranslator.FromHtml("#bf812d"))
                        pal.Add(ColorTranslator.FromHtml("#dfc27d"))
                        pal.Add(ColorTranslator.FromHtml("#f6e8c3"))
                        ' Index 4 of 9, the middle for n = 9.
                        pal.Add(ColorTranslator.FromHtml("#f5f5f5"))
                        pal.Add(ColorTranslator.FromHtml("#c7eae5"))
                        pal.Add(ColorTranslator.FromHtml("#80cdc1"))
                        pal.Add(ColorTranslator.FromHtml("#35978f"))
                        pal.Add(ColorTranslator.FromHtml("#01665e"))
                    ElseIf n = 10 Then
                        ' #543005 and #003c30 occur only as the outermost entries of the n = 10
                        ' and 11-or-more lists.
                        pal.Add(ColorTranslator.FromHtml("#543005"))
                        pal.Add(ColorTranslator.FromHtml("#8c510a"))
                        pal.Add(ColorTranslator.FromHtml("#bf812d"))
                        pal.Add(ColorTranslator.FromHtml("#dfc27d"))
                        pal.Add(ColorTranslator.FromHtml("#f6e8c3"))
                        pal.Add(ColorTranslator.FromHtml("#c7eae5"))
                        pal.Add(ColorTranslator.FromHtml("#80cdc1"))
                        pal.Add(ColorTranslator.FromHtml("#35978f"))
                        pal.Add(ColorTranslator.FromHtml("#01665e"))
                        pal.Add(ColorTranslator.FromHtml("#003c30"))
                    ElseIf n >= 11 Then
                        ' For n = 12, sample 5 at 5 / 11 ≈ 0.4545 falls in segment 4, from #f6e8c3
                        ' to #f5f5f5, with t ≈ 0.5455. 246 - 0.5455 ≈ 245.5, 232 + 13 × 0.5455 ≈
                        ' 239.1 and 195 + 50 × 0.5455 ≈ 222.3 give #f5efde.
                        pal.Add(ColorTranslator.FromHtml("#543005"))
                        pal.Add(ColorTranslator.FromHtml("#8c510a"))
                        pal.Add(ColorTranslator.FromHtml("#bf812d"))
                        pal.Add(ColorTranslator.FromHtml("#dfc27d"))
                        pal.Add(ColorTranslator.FromHtml("#f6e8c3"))
                        ' Index 5 of 11, which lies at 0.5 on the axis when the list is resampled.
                        pal.Add(ColorTranslator.FromHtml("#f5f5f5"))
                        pal.Add(ColorTranslator.FromHtml("#c7eae5"))
                        pal.Add(ColorTranslator.FromHtml("#80cdc1"))
                        pal.Add(ColorTranslator.FromHtml("#35978f"))
                        pal.Add(ColorTranslator.FromHtml("#01665e"))
                        pal.Add(ColorTranslator.FromHtml("#003c30"))
                    End If

                ' The middle entry #f7f7f7 appears only in the odd-n lists. Lists exist for n = 3
                ' to 10, and there are 11 entries for n of 11 or more.
                Case "divPRGn"
                    ' pal is a local list, so nothing built by an earlier call carries into this
                    ' chain.
                    If n = 3 Then
                        ' #af8dc3 and #7fbf7b return as entries 1 and 4 of the n = 6 list and
                        ' entries 1 and 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#af8dc3"))
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#7fbf7b"))
                    ElseIf n = 4 Then
                        ' #7b3294 and #008837 are the ends only for n = 4 and 5. n = 6 to 9 end at
                        ' #762a83 and #1b7837, and n of 10 or more at #40004b and #00441b.
                        pal.Add(ColorTranslator.FromHtml("#7b3294"))
                        pal.Add(ColorTranslator.FromHtml("#c2a5cf"))
                        pal.Add(ColorTranslator.FromHtml("#a6dba0"))
                        pal.Add(ColorTranslator.FromHtml("#008837"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#7b3294"))
                        pal.Add(ColorTranslator.FromHtml("#c2a5cf"))
                        ' Index 2 of 5, the middle for n = 5.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#a6dba0"))
                        pal.Add(ColorTranslator.FromHtml("#008837"))
                    ElseIf n = 6 Then
                        ' #762a83 and #1b7837 bound the lists for n = 6 to 9 and are the second
                        ' and second-to-last entries of the n = 10 and 11-entry lists.
                        pal.Add(ColorTranslator.FromHtml("#762a83"))
                        pal.Add(ColorTranslator.FromHtml("#af8dc3"))
                        pal.Add(ColorTranslator.FromHtml("#e7d4e8"))
                        pal.Add(ColorTranslator.FromHtml("#d9f0d3"))
                        pal.Add(ColorTranslator.FromHtml("#7fbf7b"))
                        pal.Add(ColorTranslator.FromHtml("#1b7837"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#762a83"))
                        pal.Add(ColorTranslator.FromHtml("#af8dc3"))
                        pal.Add(ColorTranslator.FromHtml("#e7d4e8"))
                        ' Index 3 of 7. #e7d4e8 and #d9f0d3 sit on either side of the centre in
                        ' every list from n = 6 to 11.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#d9f0d3"))
                        pal.Add(ColorTranslator.FromHtml("#7fbf7b"))
                        pal.Add(ColorTranslator.FromHtml("#1b7837"))
                    ElseIf n = 8 Then
                        ' Against n = 6, this list inserts #9970ab and #c2a5cf on one side and
                        ' #a6dba0 and #5aae61 on the other, and drops #af8dc3 and #7fbf7b.
                        pal.Add(ColorTranslator.FromHtml("#762a83"))
                        pal.Add(ColorTranslator.FromHtml("#9970ab"))
                        pal.Add(ColorTranslator.FromHtml("#c2a5cf"))
                        pal.Add(ColorTranslator.FromHtml("#e7d4e8"))
                        pal.Add(ColorTranslator.FromHtml("#d9f0d3"))
                        pal.Add(ColorTranslator.FromHtml("#a6dba0"))
                        pal.Add(ColorTranslator.FromHtml("#5aae61"))
                        pal.Add(ColorTranslator.FromHtml("#1b7837"))
                    ElseIf n = 9 Then
                        pal.Add(ColorTranslator.FromHtml("#762a83"))
                        pal.Add(ColorTranslator.FromHtml("#9970ab"))
                        pal.Add(ColorTranslator.FromHtml("#c2a5cf"))
                        pal.Add(ColorTranslator.FromHtml("#e7d4e8"))
                        ' Index 4 of 9, the middle for n = 9.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#d9f0d3"))
                        pal.Add(ColorTranslator.FromHtml("#a6dba0"))
                        pal.Add(ColorTranslator.FromHtml("#5aae61"))
                        pal.Add(ColorTranslator.FromHtml("#1b7837"))
                    ElseIf n = 10 Then
                        ' #40004b opens only the n = 10 and 11-or-more lists.
                        pal.Add(ColorTranslator.FromHtml("#40004b"))
                        pal.Add(ColorTranslator.FromHtml("#762a83"))
                        pal.Add(ColorTranslator.FromHtml("#9970ab"))
                        pal.Add(ColorTranslator.FromHtml("#c2a5cf"))
                        pal.Add(ColorTranslator.FromHtml("#e7d4e8"))
                        pal.Add(ColorTranslator.FromHtml("#d9f0d3"))
                        pal.Add(ColorTranslator.FromHtml("#a6dba0"))
                        pal.Add(ColorTranslator.FromHtml("#5aae61"))
                        pal.Add(ColorTranslator.FromHtml("#1b7837"))
                        ' #00441b, the last entry for n of 10 or more, is also the last entry of
                        ' the seqGreens and seqBuGn 9-entry lists.
                        pal.Add(ColorTranslator.FromHtml("#00441b"))
                    ElseIf n >= 11 Then
                        ' For n = 12, sample 1 at 1 / 11 ≈ 0.0909 lies in segment 0 with t ≈
                        ' 0.9091, blending #40004b toward #762a83. 64 + 54 × 0.9091 ≈ 113.1, 42 ×
                        ' 0.9091 ≈ 38.2 and 75 + 56 × 0.9091 ≈ 125.9 give #71267e.
                        pal.Add(ColorTranslator.FromHtml("#40004b"))
                        pal.Add(ColorTranslator.FromHtml("#762a83"))
                        pal.Add(ColorTranslator.FromHtml("#9970ab"))
                        pal.Add(ColorTranslator.FromHtml("#c2a5cf"))
                        pal.Add(ColorTranslator.FromHtml("#e7d4e8"))
                        ' Index 5 of 11, the centre entry at 0.5 on the axis.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#d9f0d3"))
                        pal.Add(ColorTranslator.FromHtml("#a6dba0"))
                        pal.Add(ColorTranslator.FromHtml("#5aae61"))
                        pal.Add(ColorTranslator.FromHtml("#1b7837"))
                        pal.Add(ColorTranslator.FromHtml("#00441b"))
                    End If


                ' The middle entry #f7f7f7 appears only in the odd-n lists. Lists exist for n = 3
                ' to 10, and there are 11 entries beyond that.
                Case "divPiYG"
                    If n = 3 Then
                        ' #e9a3c9 and #a1d76a return as entries 1 and 4 of the n = 6 list and
                        ' entries 1 and 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#e9a3c9"))
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#a1d76a"))
                    ElseIf n = 4 Then
                        ' #d01c8b and #4dac26 are the ends only for n = 4 and 5. n = 6 to 9 end at
                        ' #c51b7d and #4d9221, and n of 10 or more at #8e0152 and #276419.
                        pal.Add(ColorTranslator.FromHtml("#d01c8b"))
                        pal.Add(ColorTranslator.FromHtml("#f1b6da"))
                        pal.Add(ColorTranslator.FromHtml("#b8e186"))
                        pal.Add(ColorTranslator.FromHtml("#4dac26"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#d01c8b"))
                        pal.Add(ColorTranslator.FromHtml("#f1b6da"))
                        ' Index 2 of 5, the middle for n = 5.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#b8e186"))
                        pal.Add(ColorTranslator.FromHtml("#4dac26"))
                    ElseIf n = 6 Then
                        ' #c51b7d and #4d9221 bound the lists for n = 6 to 9 and are the second
                        ' and second-to-last entries of the n = 10 and 11-entry lists.
                        pal.Add(ColorTranslator.FromHtml("#c51b7d"))
                        pal.Add(ColorTranslator.FromHtml("#e9a3c9"))
                        pal.Add(ColorTranslator.FromHtml("#fde0ef"))
                        pal.Add(ColorTranslator.FromHtml("#e6f5d0"))
                        pal.Add(ColorTranslator.FromHtml("#a1d76a"))
                        pal.Add(ColorTranslator.FromHtml("#4d9221"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#c51b7d"))
                        pal.Add(ColorTranslator.FromHtml("#e9a3c9"))
                        pal.Add(ColorTranslator.FromHtml("#fde0ef"))
                        ' Index 3 of 7. #fde0ef and #e6f5d0 sit on either side of the centre in
                        ' every list from n = 6 to 11.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#e6f5d0"))
                        pal.Add(ColorTranslator.FromHtml("#a1d76a"))
                        pal.Add(ColorTranslator.FromHtml("#4d9221"))
                    ElseIf n = 8 Then
                        ' Against n = 6, this list inserts #de77ae and #f1b6da on one side and
                        ' #b8e186 and #7fbc41 on the other, and drops #e9a3c9 and #a1d76a.
                        pal.Add(ColorTranslator.FromHtml("#c51b7d"))
                        pal.Add(ColorTranslator.FromHtml("#de77ae"))
                        pal.Add(ColorTranslator.FromHtml("#f1b6da"))
                        pal.Add(ColorTranslator.FromHtml("#fde0ef"))
                        pal.Add(ColorTranslator.FromHtml("#e6f5d0"))
                        pal.Add(ColorTranslator.FromHtml("#b8e186"))
                        pal.Add(ColorTranslator.FromHtml("#7fbc41"))
                        pal.Add(ColorTranslator.FromHtml("#4d9221"))
                    ElseIf n = 9 Then
                        pal.Add(ColorTranslator.FromHtml("#c51b7d"))
                        pal.Add(ColorTranslator.FromHtml("#de77ae"))
                        pal.Add(ColorTranslator.FromHtml("#f1b6da"))
                        pal.Add(ColorTranslator.FromHtml("#fde0ef"))
                        ' Index 4 of 9, the middle for n = 9.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#e6f5d0"))
                        pal.Add(ColorTranslator.FromHtml("#b8e186"))
                        pal.Add(ColorTranslator.FromHtml("#7fbc41"))
                        pal.Add(ColorTranslator.FromHtml("#4d9221"))
                    ElseIf n = 10 Then
                        ' #8e0152 and #276419 occur only as the outermost entries of the n = 10
                        ' and 11-or-more lists.
                        pal.Add(ColorTranslator.FromHtml("#8e0152"))
                        pal.Add(ColorTranslator.FromHtml("#c51b7d"))
                        pal.Add(ColorTranslator.FromHtml("#de77ae"))
                        pal.Add(ColorTranslator.FromHtml("#f1b6da"))
                        pal.Add(ColorTranslator.FromHtml("#fde0ef"))
                        pal.Add(ColorTranslator.FromHtml("#e6f5d0"))
                        pal.Add(ColorTranslator.FromHtml("#b8e186"))
                        pal.Add(ColorTranslator.FromHtml("#7fbc41"))
                        pal.Add(ColorTranslator.FromHtml("#4d9221"))
                        pal.Add(ColorTranslator.FromHtml("#276419"))
                    ElseIf n >= 11 Then
                        ' For n = 12, sample 1 lies in segment 0 with t = 10 / 11 ≈ 0.9091,
                        ' blending #8e0152 toward #c51b7d. 142 + 55 × 0.9091 = 192, 1 + 26 ×
                        ' 0.9091 ≈ 24.6 and 82 + 43 × 0.9091 ≈ 121.1 give #c01979.
                        pal.Add(ColorTranslator.FromHtml("#8e0152"))
                        pal.Add(ColorTranslator.FromHtml("#c51b7d"))
                        pal.Add(ColorTranslator.FromHtml("#de77ae"))
                        pal.Add(ColorTranslator.FromHtml("#f1b6da"))
                        pal.Add(ColorTranslator.FromHtml("#fde0ef"))
                        ' Index 5 of 11, the centre entry.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#e6f5d0"))
                        pal.Add(ColorTranslator.FromHtml("#b8e186"))
                        pal.Add(ColorTranslator.FromHtml("#7fbc41"))
                        pal.Add(ColorTranslator.FromHtml("#4d9221"))
                        pal.Add(ColorTranslator.FromHtml("#276419"))
                    End If

                ' The middle entry #f7f7f7 appears only for odd n. Each even-n list is the next
                ' odd-n list minus that entry. The 11-entry list serves n of 11 or more.
                Case "divRdBu"
                    If n = 3 Then
                        ' #ef8a62 and #67a9cf return as entries 1 and 4 of the n = 6 list and
                        ' entries 1 and 5 of the n = 7 list. The divRdGy n = 3 list starts with
                        ' the same #ef8a62.
                        pal.Add(ColorTranslator.FromHtml("#ef8a62"))
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#67a9cf"))
                    ElseIf n = 4 Then
                        ' #ca0020 and #0571b0 are the ends only for n = 4 and 5. n = 6 to 9 end at
                        ' #b2182b and #2166ac, and n of 10 or more at #67001f and #053061.
                        pal.Add(ColorTranslator.FromHtml("#ca0020"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        pal.Add(ColorTranslator.FromHtml("#92c5de"))
                        pal.Add(ColorTranslator.FromHtml("#0571b0"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#ca0020"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        ' Index 2 of 5, the middle for n = 5.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#92c5de"))
                        pal.Add(ColorTranslator.FromHtml("#0571b0"))
                    ElseIf n = 6 Then
                        ' #b2182b and #2166ac bound the lists for n = 6 to 9 and are the second
                        ' and second-to-last entries of the n = 10 and 11-entry lists.
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#ef8a62"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        pal.Add(ColorTranslator.FromHtml("#d1e5f0"))
                        pal.Add(ColorTranslator.FromHtml("#67a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#2166ac"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#ef8a62"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        ' Index 3 of 7. #fddbc7 and #d1e5f0 sit on either side of the centre in
                        ' every list from n = 6 to 11.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#d1e5f0"))
                        pal.Add(ColorTranslator.FromHtml("#67a9cf"))
                        pal.Add(ColorTranslator.FromHtml("#2166ac"))
                    ElseIf n = 8 Then
                        ' Against n = 6, this list inserts #d6604d and #f4a582 on one side and
                        ' #92c5de and #4393c3 on the other, and drops #ef8a62 and #67a9cf.
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#d6604d"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        pal.Add(ColorTranslator.FromHtml("#d1e5f0"))
                        pal.Add(ColorTranslator.FromHtml("#92c5de"))
                        pal.Add(ColorTranslator.FromHtml("#4393c3"))
                        pal.Add(ColorTranslator.FromHtml("#2166ac"))
                    ElseIf n = 9 Then
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#d6604d"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        ' Index 4 of 9, the middle for n = 9.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#d1e5f0"))
                        pal.Add(ColorTranslator.FromHtml("#92c5de"))
                        pal.Add(ColorTranslator.FromHtml("#4393c3"))
                        pal.Add(ColorTranslator.FromHtml("#2166ac"))
                    ElseIf n = 10 Then
                        ' #67001f, first here and in the 11-entry list, is also the last entry of
                        ' the seqPuRd 9-entry list.
                        pal.Add(ColorTranslator.FromHtml("#67001f"))
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#d6604d"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        pal.Add(ColorTranslator.FromHtml("#d1e5f0"))
                        pal.Add(ColorTranslator.FromHtml("#92c5de"))
                        pal.Add(ColorTranslator.FromHtml("#4393c3"))
                        pal.Add(ColorTranslator.FromHtml("#2166ac"))
                        pal.Add(ColorTranslator.FromHtml("#053061"))
                    ElseIf n >= 11 Then
                        ' The first five entries below, up to #fddbc7, are the same five that open
                        ' the divRdGy 11-entry list. The two lists part from the middle entry on.
                        pal.Add(ColorTranslator.FromHtml("#67001f"))
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#d6604d"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        ' Index 5 of 11, the centre entry.
                        pal.Add(ColorTranslator.FromHtml("#f7f7f7"))
                        pal.Add(ColorTranslator.FromHtml("#d1e5f0"))
                        pal.Add(ColorTranslator.FromHtml("#92c5de"))
                        pal.Add(ColorTranslator.FromHtml("#4393c3"))
                        pal.Add(ColorTranslator.FromHtml("#2166ac"))
                        pal.Add(ColorTranslator.FromHtml("#053061"))
                    End If

                ' The middle entry here is #ffffff, present only in the odd-n lists. Lists exist
                ' for n = 3 to 10, and there are 11 entries for n of 11 or more.
                Case "divRdGy"
                    If n = 3 Then
                        ' Here the middle is #ffffff, and #ef8a62 is the same first colour that
                        ' divRdBu uses for n = 3.
                        pal.Add(ColorTranslator.FromHtml("#ef8a62"))
                        pal.Add(ColorTranslator.FromHtml("#ffffff"))
                        pal.Add(ColorTranslator.FromHtml("#999999"))
                    ElseIf n = 4 Then
                        ' #ca0020 and #f4a582 are the same first two entries as the divRdBu n = 4
                        ' list, while this list ends in #bababa and #404040.
                        pal.Add(ColorTranslator.FromHtml("#ca0020"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        pal.Add(ColorTranslator.FromHtml("#bababa"))
                        pal.Add(ColorTranslator.FromHtml("#404040"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#ca0020"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        ' Index 2 of 5, the middle for n = 5.
                        pal.Add(ColorTranslator.FromHtml("#ffffff"))
                        pal.Add(ColorTranslator.FromHtml("#bababa"))
                        pal.Add(ColorTranslator.FromHtml("#404040"))
                    ElseIf n = 6 Then
                        ' The first three entries equal the divRdBu n = 6 list. From #e0e0e0 on,
                        ' this name's own colours follow.
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#ef8a62"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        pal.Add(ColorTranslator.FromHtml("#e0e0e0"))
                        pal.Add(ColorTranslator.FromHtml("#999999"))
                        pal.Add(ColorTranslator.FromHtml("#4d4d4d"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#ef8a62"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        ' Index 3 of 7, between #fddbc7 and #e0e0e0.
                        pal.Add(ColorTranslator.FromHtml("#ffffff"))
                        pal.Add(ColorTranslator.FromHtml("#e0e0e0"))
                        pal.Add(ColorTranslator.FromHtml("#999999"))
                        pal.Add(ColorTranslator.FromHtml("#4d4d4d"))
                    ElseIf n = 8 Then
                        ' Against n = 6, this list inserts #d6604d and #f4a582 on one side and
                        ' #bababa and #878787 on the other, and drops #ef8a62 and #999999.
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#d6604d"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        pal.Add(ColorTranslator.FromHtml("#e0e0e0"))
                        pal.Add(ColorTranslator.FromHtml("#bababa"))
                        pal.Add(ColorTranslator.FromHtml("#878787"))
                        pal.Add(ColorTranslator.FromHtml("#4d4d4d"))
                    ElseIf n = 9 Then
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#d6604d"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        ' Index 4 of 9, the middle for n = 9.
                        pal.Add(ColorTranslator.FromHtml("#ffffff"))
                        pal.Add(ColorTranslator.FromHtml("#e0e0e0"))
                        pal.Add(ColorTranslator.FromHtml("#bababa"))
                        pal.Add(ColorTranslator.FromHtml("#878787"))
                        pal.Add(ColorTranslator.FromHtml("#4d4d4d"))
                    ElseIf n = 10 Then
                        ' #67001f and #1a1a1a occur only as the outermost entries of the n = 10
                        ' and 11-or-more lists.
                        pal.Add(ColorTranslator.FromHtml("#67001f"))
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#d6604d"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        pal.Add(ColorTranslator.FromHtml("#e0e0e0"))
                        pal.Add(ColorTranslator.FromHtml("#bababa"))
                        pal.Add(ColorTranslator.FromHtml("#878787"))
                        pal.Add(ColorTranslator.FromHtml("#4d4d4d"))
                        pal.Add(ColorTranslator.FromHtml("#1a1a1a"))
                    ElseIf n >= 11 Then
                        ' For n = 12, sample 10 at 10 / 11 ≈ 0.9091 falls in segment 9, from
                        ' #4d4d4d at 0.9 to #1a1a1a at 1, with t ≈ 0.0909. Each channel is 77 - 51
                        ' × 0.0909 ≈ 72.4, which gives #484848.
                        pal.Add(ColorTranslator.FromHtml("#67001f"))
                        pal.Add(ColorTranslator.FromHtml("#b2182b"))
                        pal.Add(ColorTranslator.FromHtml("#d6604d"))
                        pal.Add(ColorTranslator.FromHtml("#f4a582"))
                        pal.Add(ColorTranslator.FromHtml("#fddbc7"))
                        ' Index 5 of 11, the centre at 0.5 when the list is resampled.
                        pal.Add(ColorTranslator.FromHtml("#ffffff"))
                        pal.Add(ColorTranslator.FromHtml("#e0e0e0"))
                        pal.Add(ColorTranslator.FromHtml("#bababa"))
                        pal.Add(ColorTranslator.FromHtml("#878787"))
                        pal.Add(ColorTranslator.FromHtml("#4d4d4d"))
                        pal.Add(ColorTranslator.FromHtml("#1a1a1a"))
                    End If

                ' The middle entry #ffffbf appears only for odd n. Lists exist for n = 3 to 10,
                ' and the 11-entry list serves larger n.
                Case "divRdYlBu"
                    If n = 3 Then
                        ' #fc8d59 and #91bfdb return as entries 1 and 4 of the n = 6 list and
                        ' entries 1 and 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#91bfdb"))
                    ElseIf n = 4 Then
                        ' #d7191c and #2c7bb6 are the ends only for n = 4 and 5. n = 6 to 9 end at
                        ' #d73027 and #4575b4, and n of 10 or more at #a50026 and #313695.
                        pal.Add(ColorTranslator.FromHtml("#d7191c"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#abd9e9"))
                        pal.Add(ColorTranslator.FromHtml("#2c7bb6"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#d7191c"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        ' Index 2 of 5, the middle for n = 5.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#abd9e9"))
                        pal.Add(ColorTranslator.FromHtml("#2c7bb6"))
                    ElseIf n = 6 Then
                        ' #d73027 and #4575b4 bound the lists for n = 6 to 9 and are the second
                        ' and second-to-last entries of the n = 10 and 11-entry lists.
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#fee090"))
                        pal.Add(ColorTranslator.FromHtml("#e0f3f8"))
                        pal.Add(ColorTranslator.FromHtml("#91bfdb"))
                        pal.Add(ColorTranslator.FromHtml("#4575b4"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#fee090"))
                        ' Index 3 of 7. #fee090 and #e0f3f8 sit on either side of the centre in
                        ' every list from n = 6 to 11.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#e0f3f8"))
                        pal.Add(ColorTranslator.FromHtml("#91bfdb"))
                        pal.Add(ColorTranslator.FromHtml("#4575b4"))
                    ElseIf n = 8 Then
                        ' Against n = 6, this list inserts #f46d43 and #fdae61 on one side and
                        ' #abd9e9 and #74add1 on the other, and drops #fc8d59 and #91bfdb.
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee090"))
                        pal.Add(ColorTranslator.FromHtml("#e0f3f8"))
                        pal.Add(ColorTranslator.FromHtml("#abd9e9"))
                        pal.Add(ColorTranslator.FromHtml("#74add1"))
                        pal.Add(ColorTranslator.FromHtml("#4575b4"))
                    ElseIf n = 9 Then
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee090"))
                        ' Index 4 of 9, the middle for n = 9.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#e0f3f8"))
                        pal.Add(ColorTranslator.FromHtml("#abd9e9"))
                        pal.Add(ColorTranslator.FromHtml("#74add1"))
                        pal.Add(ColorTranslator.FromHtml("#4575b4"))
                    ElseIf n = 10 Then
                        ' #a50026, first for n of 10 or more, is also the first entry of the
                        ' divRdYlGn lists of that length.
                        pal.Add(ColorTranslator.FromHtml("#a50026"))
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee090"))
                        pal.Add(ColorTranslator.FromHtml("#e0f3f8"))
                        pal.Add(ColorTranslator.FromHtml("#abd9e9"))
                        pal.Add(ColorTranslator.FromHtml("#74add1"))
                        pal.Add(ColorTranslator.FromHtml("#4575b4"))
                        pal.Add(ColorTranslator.FromHtml("#313695"))
                    ElseIf n >= 11 Then
                        ' The first four entries and the middle #ffffbf match the divRdYlGn
                        ' 11-entry list, which has #fee08b where this one has #fee090.
                        pal.Add(ColorTranslator.FromHtml("#a50026"))
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee090"))
                        ' Index 5 of 11, the centre entry.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#e0f3f8"))
                        pal.Add(ColorTranslator.FromHtml("#abd9e9"))
                        pal.Add(ColorTranslator.FromHtml("#74add1"))
                        pal.Add(ColorTranslator.FromHtml("#4575b4"))
                        pal.Add(ColorTranslator.FromHtml("#313695"))
                    End If

                ' The middle entry #ffffbf appears only for odd n. Each even-n list is the next
                ' odd-n list minus that entry. There are 11 entries for n of 11 or more.
                Case "divSpectral"
                    If n = 3 Then
                        ' #fc8d59 and #99d594 return as entries 1 and 4 of the n = 6 list and
                        ' entries 1 and 5 of the n = 7 list. #fc8d59 also heads the n = 3 lists of
                        ' divRdYlBu and divRdYlGn.
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#99d594"))
                    ElseIf n = 4 Then
                        ' The first two entries, #d7191c and #fdae61, also open the n = 4 lists of
                        ' divRdYlBu and divRdYlGn, so these three names differ at n = 4 only in
                        ' their last two colours.
                        pal.Add(ColorTranslator.FromHtml("#d7191c"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#abdda4"))
                        pal.Add(ColorTranslator.FromHtml("#2b83ba"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#d7191c"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        ' Index 2 of 5, the middle for n = 5.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#abdda4"))
                        pal.Add(ColorTranslator.FromHtml("#2b83ba"))
                    ElseIf n = 6 Then
                        ' #d53e4f and #3288bd bound the lists for n = 6 to 9 and are the second
                        ' and second-to-last entries of the n = 10 and 11-entry lists.
                        pal.Add(ColorTranslator.FromHtml("#d53e4f"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        pal.Add(ColorTranslator.FromHtml("#e6f598"))
                        pal.Add(ColorTranslator.FromHtml("#99d594"))
                        pal.Add(ColorTranslator.FromHtml("#3288bd"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#d53e4f"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        ' Index 3 of 7. #fee08b and #e6f598 sit on either side of the centre in
                        ' every list from n = 6 to 11.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#e6f598"))
                        pal.Add(ColorTranslator.FromHtml("#99d594"))
                        pal.Add(ColorTranslator.FromHtml("#3288bd"))
                    ElseIf n = 8 Then
                        ' Against n = 6, this list inserts #f46d43 and #fdae61 on one side and
                        ' #abdda4 and #66c2a5 on the other, and drops #fc8d59 and #99d594.
                        pal.Add(ColorTranslator.FromHtml("#d53e4f"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        pal.Add(ColorTranslator.FromHtml("#e6f598"))
                        pal.Add(ColorTranslator.FromHtml("#abdda4"))
                        pal.Add(ColorTranslator.FromHtml("#66c2a5"))
                        pal.Add(ColorTranslator.FromHtml("#3288bd"))
                    ElseIf n = 9 Then
                        pal.Add(ColorTranslator.FromHtml("#d53e4f"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        ' Index 4 of 9, the middle for n = 9.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#e6f598"))
                        pal.Add(ColorTranslator.FromHtml("#abdda4"))
                        pal.Add(ColorTranslator.FromHtml("#66c2a5"))
                        pal.Add(ColorTranslator.FromHtml("#3288bd"))
                    ElseIf n = 10 Then
                        ' #9e0142 and #5e4fa2 occur only as the outermost entries of the n = 10
                        ' and 11-or-more lists.
                        pal.Add(ColorTranslator.FromHtml("#9e0142"))
                        pal.Add(ColorTranslator.FromHtml("#d53e4f"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        pal.Add(ColorTranslator.FromHtml("#e6f598"))
                        pal.Add(ColorTranslator.FromHtml("#abdda4"))
                        pal.Add(ColorTranslator.FromHtml("#66c2a5"))
                        pal.Add(ColorTranslator.FromHtml("#3288bd"))
                        pal.Add(ColorTranslator.FromHtml("#5e4fa2"))
                    ElseIf n >= 11 Then
                        ' For n = 12, sample 5 at 5 / 11 ≈ 0.4545 lies in segment 4, from #fee08b
                        ' to #ffffbf, with t ≈ 0.5455. 254 + 0.5455 ≈ 254.5, 224 + 31 × 0.5455 ≈
                        ' 240.9 and 139 + 52 × 0.5455 ≈ 167.4 give #fff1a7.
                        pal.Add(ColorTranslator.FromHtml("#9e0142"))
                        pal.Add(ColorTranslator.FromHtml("#d53e4f"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        ' Index 5 of 11, the centre entry.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#e6f598"))
                        pal.Add(ColorTranslator.FromHtml("#abdda4"))
                        pal.Add(ColorTranslator.FromHtml("#66c2a5"))
                        pal.Add(ColorTranslator.FromHtml("#3288bd"))
                        pal.Add(ColorTranslator.FromHtml("#5e4fa2"))
                    End If

                ' The middle entry #ffffbf appears only for odd n. Lists exist for n = 3 to 10,
                ' and 11 entries serve n of 11 or more.
                Case "divRdYlGn"
                    If n = 3 Then
                        ' #fc8d59 and #91cf60 return as entries 1 and 4 of the n = 6 list and
                        ' entries 1 and 5 of the n = 7 list.
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#91cf60"))
                    ElseIf n = 4 Then
                        ' #d7191c and #1a9641 are the ends only for n = 4 and 5. n = 6 to 9 end at
                        ' #d73027 and #1a9850, and n of 10 or more at #a50026 and #006837.
                        pal.Add(ColorTranslator.FromHtml("#d7191c"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#a6d96a"))
                        pal.Add(ColorTranslator.FromHtml("#1a9641"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#d7191c"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        ' Index 2 of 5, the middle for n = 5.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#a6d96a"))
                        pal.Add(ColorTranslator.FromHtml("#1a9641"))
                    ElseIf n = 6 Then
                        ' #d73027 and #1a9850 bound the lists for n = 6 to 9 and are the second
                        ' and second-to-last entries of the n = 10 and 11-entry lists.
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        pal.Add(ColorTranslator.FromHtml("#d9ef8b"))
                        pal.Add(ColorTranslator.FromHtml("#91cf60"))
                        pal.Add(ColorTranslator.FromHtml("#1a9850"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d59"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        ' Index 3 of 7. #fee08b and #d9ef8b sit on either side of the centre in
                        ' every list from n = 6 to 11.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#d9ef8b"))
                        pal.Add(ColorTranslator.FromHtml("#91cf60"))
                        pal.Add(ColorTranslator.FromHtml("#1a9850"))
                    ElseIf n = 8 Then
                        ' Against n = 6, this list inserts #f46d43 and #fdae61 on one side and
                        ' #a6d96a and #66bd63 on the other, and drops #fc8d59 and #91cf60.
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        pal.Add(ColorTranslator.FromHtml("#d9ef8b"))
                        pal.Add(ColorTranslator.FromHtml("#a6d96a"))
                        pal.Add(ColorTranslator.FromHtml("#66bd63"))
                        pal.Add(ColorTranslator.FromHtml("#1a9850"))
                    ElseIf n = 9 Then
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        ' Index 4 of 9, the middle for n = 9.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#d9ef8b"))
                        pal.Add(ColorTranslator.FromHtml("#a6d96a"))
                        pal.Add(ColorTranslator.FromHtml("#66bd63"))
                        pal.Add(ColorTranslator.FromHtml("#1a9850"))
                    ElseIf n = 10 Then
                        ' #006837, last for n of 10 or more, is also entry 7 of the seqYlGn
                        ' 9-entry list and the last entry of its n = 5 and n = 6 lists.
                        pal.Add(ColorTranslator.FromHtml("#a50026"))
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        pal.Add(ColorTranslator.FromHtml("#d9ef8b"))
                        pal.Add(ColorTranslator.FromHtml("#a6d96a"))
                        pal.Add(ColorTranslator.FromHtml("#66bd63"))
                        pal.Add(ColorTranslator.FromHtml("#1a9850"))
                        pal.Add(ColorTranslator.FromHtml("#006837"))
                    ElseIf n >= 11 Then
                        ' For n = 12, sample 1 blends #a50026 toward #d73027 with t ≈ 0.9091. 165
                        ' + 50 × 0.9091 ≈ 210.5, 48 × 0.9091 ≈ 43.6 and 38 + 0.9091 ≈ 38.9 give
                        ' #d22c27.
                        pal.Add(ColorTranslator.FromHtml("#a50026"))
                        pal.Add(ColorTranslator.FromHtml("#d73027"))
                        pal.Add(ColorTranslator.FromHtml("#f46d43"))
                        pal.Add(ColorTranslator.FromHtml("#fdae61"))
                        pal.Add(ColorTranslator.FromHtml("#fee08b"))
                        ' Index 5 of 11, the centre entry.
                        pal.Add(ColorTranslator.FromHtml("#ffffbf"))
                        pal.Add(ColorTranslator.FromHtml("#d9ef8b"))
                        pal.Add(ColorTranslator.FromHtml("#a6d96a"))
                        pal.Add(ColorTranslator.FromHtml("#66bd63"))
                        pal.Add(ColorTranslator.FromHtml("#1a9850"))
                        pal.Add(ColorTranslator.FromHtml("#006837"))
                    End If
                    '----------------
                    'qualitative
                    '----------------

                Case "qualAccent"
                    ' "qual" names: each longer list repeats the shorter one and appends one
                    ' entry, so category k keeps the same colour whatever n is. qualAccent stops
                    ' at 8 entries. For n above 8, the resampling step blends neighbouring
                    ' entries, which gives colours lying between two categories rather than
                    ' further entries of the list. n below 3 leaves pal empty.
                    If n = 3 Then
                        ' With n = 3 these three are the result, and no longer list of this name
                        ' changes them; each only appends.
                        pal.Add(ColorTranslator.FromHtml("#7fc97f"))
                        pal.Add(ColorTranslator.FromHtml("#beaed4"))
                        pal.Add(ColorTranslator.FromHtml("#fdc086"))
                    ElseIf n = 4 Then
                        ' Entries 0 to 2 repeat the n = 3 list exactly, and #ffff99 is the one
                        ' addition.
                        pal.Add(ColorTranslator.FromHtml("#7fc97f"))
                        pal.Add(ColorTranslator.FromHtml("#beaed4"))
                        pal.Add(ColorTranslator.FromHtml("#fdc086"))
                        ' #ffff99 also appears in qualPaired as its entry 10, which that name adds
                        ' only for n of 11 or more.
                        pal.Add(ColorTranslator.FromHtml("#ffff99"))
                    ElseIf n = 5 Then
                        ' Entries 0 to 3 repeat the n = 4 list, and #386cb0 is appended as
                        ' category 4.
                        pal.Add(ColorTranslator.FromHtml("#7fc97f"))
                        pal.Add(ColorTranslator.FromHtml("#beaed4"))
                        pal.Add(ColorTranslator.FromHtml("#fdc086"))
                        pal.Add(ColorTranslator.FromHtml("#ffff99"))
                        pal.Add(ColorTranslator.FromHtml("#386cb0"))
                    ElseIf n = 6 Then
                        ' Entries 0 to 4 repeat the n = 5 list, and #f0027f is appended as
                        ' category 5.
                        pal.Add(ColorTranslator.FromHtml("#7fc97f"))
                        pal.Add(ColorTranslator.FromHtml("#beaed4"))
                        pal.Add(ColorTranslator.FromHtml("#fdc086"))
                        pal.Add(ColorTranslator.FromHtml("#ffff99"))
                        pal.Add(ColorTranslator.FromHtml("#386cb0"))
                        pal.Add(ColorTranslator.FromHtml("#f0027f"))
                    ElseIf n = 7 Then
                        ' Entries 0 to 5 repeat the n = 6 list, and #bf5b17 is appended as
                        ' category 6.
                        pal.Add(ColorTranslator.FromHtml("#7fc97f"))
                        pal.Add(ColorTranslator.FromHtml("#beaed4"))
                        pal.Add(ColorTranslator.FromHtml("#fdc086"))
                        pal.Add(ColorTranslator.FromHtml("#ffff99"))
                        pal.Add(ColorTranslator.FromHtml("#386cb0"))
                        pal.Add(ColorTranslator.FromHtml("#f0027f"))
                        pal.Add(ColorTranslator.FromHtml("#bf5b17"))
                    ElseIf n >= 8 Then
                        ' For n = 9, diff is 1 / 7 ≈ 0.1429 and diffNew is 0.125, so sample 1 lies
                        ' in segment 0 with t = 0.875. It blends #7fc97f toward #beaed4 as 127 +
                        ' 63 × 0.875 ≈ 182.1, 201 - 27 × 0.875 ≈ 177.4 and 127 + 85 × 0.875 ≈
                        ' 201.4, giving #b6b1c9.
                        pal.Add(ColorTranslator.FromHtml("#7fc97f"))
                        pal.Add(ColorTranslator.FromHtml("#beaed4"))
                        pal.Add(ColorTranslator.FromHtml("#fdc086"))
                        pal.Add(ColorTranslator.FromHtml("#ffff99"))
                        pal.Add(ColorTranslator.FromHtml("#386cb0"))
                        pal.Add(ColorTranslator.FromHtml("#f0027f"))
                        pal.Add(ColorTranslator.FromHtml("#bf5b17"))
                        ' #666666 is also the last entry of qualDark2 at n of 8 or more.
                        pal.Add(ColorTranslator.FromHtml("#666666"))
                    End If

                ' Each list extends the previous one by one entry, up to 8. n of 8 or more gets
                ' all eight, and larger n is filled by blending.
                Case "qualDark2"
                    ' As with qualAccent, no branch here replaces a colour from a shorter list.
                    If n = 3 Then
                        ' These three open every list of this name, so the first three categories
                        ' keep their colours as n grows to 8.
                        pal.Add(ColorTranslator.FromHtml("#1b9e77"))
                        pal.Add(ColorTranslator.FromHtml("#d95f02"))
                        pal.Add(ColorTranslator.FromHtml("#7570b3"))
                    ElseIf n = 4 Then
                        pal.Add(ColorTranslator.FromHtml("#1b9e77"))
                        pal.Add(ColorTranslator.FromHtml("#d95f02"))
                        pal.Add(ColorTranslator.FromHtml("#7570b3"))
                        ' #e7298a, appended at n = 4, also occurs in the seqPuRd lists for n = 7
                        ' and above.
                        pal.Add(ColorTranslator.FromHtml("#e7298a"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#1b9e77"))
                        pal.Add(ColorTranslator.FromHtml("#d95f02"))
                        pal.Add(ColorTranslator.FromHtml("#7570b3"))
                        pal.Add(ColorTranslator.FromHtml("#e7298a"))
                        ' Entries 0 to 3 repeat the n = 4 list, and #66a61e is appended.
                        pal.Add(ColorTranslator.FromHtml("#66a61e"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#1b9e77"))
                        pal.Add(ColorTranslator.FromHtml("#d95f02"))
                        pal.Add(ColorTranslator.FromHtml("#7570b3"))
                        pal.Add(ColorTranslator.FromHtml("#e7298a"))
                        pal.Add(ColorTranslator.FromHtml("#66a61e"))
                        ' Entries 0 to 4 repeat the n = 5 list, and #e6ab02 is appended.
                        pal.Add(ColorTranslator.FromHtml("#e6ab02"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#1b9e77"))
                        pal.Add(ColorTranslator.FromHtml("#d95f02"))
                        pal.Add(ColorTranslator.FromHtml("#7570b3"))
                        pal.Add(ColorTranslator.FromHtml("#e7298a"))
                        pal.Add(ColorTranslator.FromHtml("#66a61e"))
                        pal.Add(ColorTranslator.FromHtml("#e6ab02"))
                        ' Entries 0 to 5 repeat the n = 6 list, and #a6761d is appended.
                        pal.Add(ColorTranslator.FromHtml("#a6761d"))
                    ElseIf n >= 8 Then
                        ' For n = 9, sample 1 lies in segment 0 with t = 0.875, blending #1b9e77
                        ' toward #d95f02. 27 + 190 × 0.875 ≈ 193.3, 158 - 63 × 0.875 ≈ 102.9 and
                        ' 119 - 117 × 0.875 ≈ 16.6 give #c16711.
                        pal.Add(ColorTranslator.FromHtml("#1b9e77"))
                        pal.Add(ColorTranslator.FromHtml("#d95f02"))
                        pal.Add(ColorTranslator.FromHtml("#7570b3"))
                        pal.Add(ColorTranslator.FromHtml("#e7298a"))
                        pal.Add(ColorTranslator.FromHtml("#66a61e"))
                        pal.Add(ColorTranslator.FromHtml("#e6ab02"))
                        pal.Add(ColorTranslator.FromHtml("#a6761d"))
                        ' #666666 closes this list, as it closes the qualAccent 8-entry list.
                        pal.Add(ColorTranslator.FromHtml("#666666"))
                    End If

                ' Each list extends the previous one by one entry, up to 12, the longest "qual"
                ' list. n of 12 or more gets all twelve.
                Case "qualPaired"
                    ' This Case has separate branches up to n = 11 and an open branch from 12, so
                    ' blending starts only above 12 for this name.
                    If n = 3 Then
                        ' These three open every list of this name, and each later branch repeats
                        ' the previous list and appends one colour.
                        pal.Add(ColorTranslator.FromHtml("#a6cee3"))
                        pal.Add(ColorTranslator.FromHtml("#1f78b4"))
                        pal.Add(ColorTranslator.FromHtml("#b2df8a"))
                    ElseIf n = 4 Then
                        pal.Add(ColorTranslator.FromHtml("#a6cee3"))
                        pal.Add(ColorTranslator.FromHtml("#1f78b4"))
                        pal.Add(ColorTranslator.FromHtml("#b2df8a"))
                        ' #33a02c is appended as category 3.
                        pal.Add(ColorTranslator.FromHtml("#33a02c"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#a6cee3"))
                        pal.Add(ColorTranslator.FromHtml("#1f78b4"))
                        pal.Add(ColorTranslator.FromHtml("#b2df8a"))
                        pal.Add(ColorTranslator.FromHtml("#33a02c"))
                        ' #fb9a99 is appended as category 4.
                        pal.Add(ColorTranslator.FromHtml("#fb9a99"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#a6cee3"))
                        pal.Add(ColorTranslator.FromHtml("#1f78b4"))
                        pal.Add(ColorTranslator.FromHtml("#b2df8a"))
                        pal.Add(ColorTranslator.FromHtml("#33a02c"))
                        pal.Add(ColorTranslator.FromHtml("#fb9a99"))
                        ' #e31a1c, appended as category 5, also occurs in the seqYlOrRd n = 4, 7,
                        ' 8 and 9-or-more lists.
                        pal.Add(ColorTranslator.FromHtml("#e31a1c"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#a6cee3"))
                        pal.Add(ColorTranslator.FromHtml("#1f78b4"))
                        pal.Add(ColorTranslator.FromHtml("#b2df8a"))
                        pal.Add(ColorTranslator.FromHtml("#33a02c"))
                        pal.Add(ColorTranslator.FromHtml("#fb9a99"))
                        pal.Add(ColorTranslator.FromHtml("#e31a1c"))
                        ' #fdbf6f is appended as category 6.
                        pal.Add(ColorTranslator.FromHtml("#fdbf6f"))
                    ElseIf n = 8 Then
                        pal.Add(ColorTranslator.FromHtml("#a6cee3"))
                        pal.Add(ColorTranslator.FromHtml("#1f78b4"))
                        pal.Add(ColorTranslator.FromHtml("#b2df8a"))
                        pal.Add(ColorTranslator.FromHtml("#33a02c"))
                        pal.Add(ColorTranslator.FromHtml("#fb9a99"))
                        pal.Add(ColorTranslator.FromHtml("#e31a1c"))
                        pal.Add(ColorTranslator.FromHtml("#fdbf6f"))
                        ' #ff7f00, appended as category 7, is also entry 4 of the qualSet1 lists
                        ' from n = 5 on.
                        pal.Add(ColorTranslator.FromHtml("#ff7f00"))
                    ElseIf n = 9 Then
                        pal.Add(ColorTranslator.FromHtml("#a6cee3"))
                        pal.Add(ColorTranslator.FromHtml("#1f78b4"))
                        pal.Add(ColorTranslator.FromHtml("#b2df8a"))
                        pal.Add(ColorTranslator.FromHtml("#33a02c"))
                        pal.Add(ColorTranslator.FromHtml("#fb9a99"))
                        pal.Add(ColorTranslator.FromHtml("#e31a1c"))
                        pal.Add(ColorTranslator.FromHtml("#fdbf6f"))
                        pal.Add(ColorTranslator.FromHtml("#ff7f00"))
                        ' #cab2d6 is appended as category 8.
                        pal.Add(ColorTranslator.FromHtml("#cab2d6"))
                    ElseIf n = 10 Then
                        pal.Add(ColorTranslator.FromHtml("#a6cee3"))
                        pal.Add(ColorTranslator.FromHtml("#1f78b4"))
                        pal.Add(ColorTranslator.FromHtml("#b2df8a"))
                        pal.Add(ColorTranslator.FromHtml("#33a02c"))
                        pal.Add(ColorTranslator.FromHtml("#fb9a99"))
                        pal.Add(ColorTranslator.FromHtml("#e31a1c"))
                        pal.Add(ColorTranslator.FromHtml("#fdbf6f"))
                        pal.Add(ColorTranslator.FromHtml("#ff7f00"))
                        pal.Add(ColorTranslator.FromHtml("#cab2d6"))
                        ' #6a3d9a is appended as category 9.
                        pal.Add(ColorTranslator.FromHtml("#6a3d9a"))
                    ElseIf n = 11 Then
                        pal.Add(ColorTranslator.FromHtml("#a6cee3"))
                        pal.Add(ColorTranslator.FromHtml("#1f78b4"))
                        pal.Add(ColorTranslator.FromHtml("#b2df8a"))
                        pal.Add(ColorTranslator.FromHtml("#33a02c"))
                        pal.Add(ColorTranslator.FromHtml("#fb9a99"))
                        pal.Add(ColorTranslator.FromHtml("#e31a1c"))
                        pal.Add(ColorTranslator.FromHtml("#fdbf6f"))
                        pal.Add(ColorTranslator.FromHtml("#ff7f00"))
                        pal.Add(ColorTranslator.FromHtml("#cab2d6"))
                        pal.Add(ColorTranslator.FromHtml("#6a3d9a"))
                        ' #ffff99, appended as category 10, is the colour qualAccent adds at n =
                        ' 4.
                        pal.Add(ColorTranslator.FromHtml("#ffff99"))
                    ElseIf n >= 12 Then
                        ' For n = 13, diff is 1 / 11 and diffNew 1 / 12, so sample 1 lies in
                        ' segment 0 with t = 11 / 12 ≈ 0.9167. 166 - 135 × 0.9167 ≈ 42.3, 206 - 86
                        ' × 0.9167 ≈ 127.2 and 227 - 47 × 0.9167 ≈ 183.9 give #2a7fb8.
                        pal.Add(ColorTranslator.FromHtml("#a6cee3"))
                        pal.Add(ColorTranslator.FromHtml("#1f78b4"))
                        pal.Add(ColorTranslator.FromHtml("#b2df8a"))
                        pal.Add(ColorTranslator.FromHtml("#33a02c"))
                        pal.Add(ColorTranslator.FromHtml("#fb9a99"))
                        pal.Add(ColorTranslator.FromHtml("#e31a1c"))
                        pal.Add(ColorTranslator.FromHtml("#fdbf6f"))
                        pal.Add(ColorTranslator.FromHtml("#ff7f00"))
                        pal.Add(ColorTranslator.FromHtml("#cab2d6"))
                        pal.Add(ColorTranslator.FromHtml("#6a3d9a"))
                        pal.Add(ColorTranslator.FromHtml("#ffff99"))
                        ' #b15928 is the twelfth and last category, reached only when n is 12 or
                        ' more.
                        pal.Add(ColorTranslator.FromHtml("#b15928"))
                    End If

                ' Each list extends the previous one by one entry, up to 9. n of 9 or more gets
                ' all nine.
                Case "qualPastel1"
                    ' Lists for n = 3 to 8 are written out, and the ninth branch serves n of 9 or
                    ' more, so blending for this name starts at n = 10.
                    If n = 3 Then
                        ' These three open every list of this name, so categories 0 to 2 keep
                        ' their colours for all n from 3 to 9.
                        pal.Add(ColorTranslator.FromHtml("#fbb4ae"))
                        pal.Add(ColorTranslator.FromHtml("#b3cde3"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                    ElseIf n = 4 Then
                        pal.Add(ColorTranslator.FromHtml("#fbb4ae"))
                        pal.Add(ColorTranslator.FromHtml("#b3cde3"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                        ' #decbe4 is appended as category 3.
                        pal.Add(ColorTranslator.FromHtml("#decbe4"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#fbb4ae"))
                        pal.Add(ColorTranslator.FromHtml("#b3cde3"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                        pal.Add(ColorTranslator.FromHtml("#decbe4"))
                        ' #fed9a6 is appended as category 4.
                        pal.Add(ColorTranslator.FromHtml("#fed9a6"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#fbb4ae"))
                        pal.Add(ColorTranslator.FromHtml("#b3cde3"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                        pal.Add(ColorTranslator.FromHtml("#decbe4"))
                        pal.Add(ColorTranslator.FromHtml("#fed9a6"))
                        ' #ffffcc, appended as category 5, is also the first colour of the seqYlGn
                        ' n = 4 to 7 lists.
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#fbb4ae"))
                        pal.Add(ColorTranslator.FromHtml("#b3cde3"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                        pal.Add(ColorTranslator.FromHtml("#decbe4"))
                        pal.Add(ColorTranslator.FromHtml("#fed9a6"))
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        ' #e5d8bd is appended as category 6.
                        pal.Add(ColorTranslator.FromHtml("#e5d8bd"))
                    ElseIf n = 8 Then
                        pal.Add(ColorTranslator.FromHtml("#fbb4ae"))
                        pal.Add(ColorTranslator.FromHtml("#b3cde3"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                        pal.Add(ColorTranslator.FromHtml("#decbe4"))
                        pal.Add(ColorTranslator.FromHtml("#fed9a6"))
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#e5d8bd"))
                        ' #fddaec is appended as category 7.
                        pal.Add(ColorTranslator.FromHtml("#fddaec"))
                    ElseIf n >= 9 Then
                        ' For n = 10, sample 1 blends #fbb4ae toward #b3cde3 with t ≈ 0.8889. 251
                        ' - 72 × 0.8889 = 187, 180 + 25 × 0.8889 ≈ 202.2 and 174 + 53 × 0.8889 ≈
                        ' 221.1 give #bbcadd.
                        pal.Add(ColorTranslator.FromHtml("#fbb4ae"))
                        pal.Add(ColorTranslator.FromHtml("#b3cde3"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                        pal.Add(ColorTranslator.FromHtml("#decbe4"))
                        pal.Add(ColorTranslator.FromHtml("#fed9a6"))
                        pal.Add(ColorTranslator.FromHtml("#ffffcc"))
                        pal.Add(ColorTranslator.FromHtml("#e5d8bd"))
                        pal.Add(ColorTranslator.FromHtml("#fddaec"))
                        ' #f2f2f2 is the ninth category, present only when n is 9 or more.
                        pal.Add(ColorTranslator.FromHtml("#f2f2f2"))
                    End If

                ' Each list extends the previous one by one entry, up to 8. n of 8 or more gets
                ' all eight.
                Case "qualPastel2"
                    ' The longest list here has 8 entries, so n = 8 returns it unchanged and n of
                    ' 9 or more blends it.
                    If n = 3 Then
                        ' These three open every list of this name.
                        pal.Add(ColorTranslator.FromHtml("#b3e2cd"))
                        pal.Add(ColorTranslator.FromHtml("#fdcdac"))
                        pal.Add(ColorTranslator.FromHtml("#cbd5e8"))
                    ElseIf n = 4 Then
                        pal.Add(ColorTranslator.FromHtml("#b3e2cd"))
                        pal.Add(ColorTranslator.FromHtml("#fdcdac"))
                        pal.Add(ColorTranslator.FromHtml("#cbd5e8"))
                        ' #f4cae4 is appended as category 3.
                        pal.Add(ColorTranslator.FromHtml("#f4cae4"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#b3e2cd"))
                        pal.Add(ColorTranslator.FromHtml("#fdcdac"))
                        pal.Add(ColorTranslator.FromHtml("#cbd5e8"))
                        pal.Add(ColorTranslator.FromHtml("#f4cae4"))
                        ' #e6f5c9 is appended as category 4.
                        pal.Add(ColorTranslator.FromHtml("#e6f5c9"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#b3e2cd"))
                        pal.Add(ColorTranslator.FromHtml("#fdcdac"))
                        pal.Add(ColorTranslator.FromHtml("#cbd5e8"))
                        pal.Add(ColorTranslator.FromHtml("#f4cae4"))
                        pal.Add(ColorTranslator.FromHtml("#e6f5c9"))
                        ' #fff2ae is appended as category 5.
                        pal.Add(ColorTranslator.FromHtml("#fff2ae"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#b3e2cd"))
                        pal.Add(ColorTranslator.FromHtml("#fdcdac"))
                        pal.Add(ColorTranslator.FromHtml("#cbd5e8"))
                        pal.Add(ColorTranslator.FromHtml("#f4cae4"))
                        pal.Add(ColorTranslator.FromHtml("#e6f5c9"))
                        pal.Add(ColorTranslator.FromHtml("#fff2ae"))
                        ' #f1e2cc is appended as category 6.
                        pal.Add(ColorTranslator.FromHtml("#f1e2cc"))
                    ElseIf n >= 8 Then
                        ' For n = 10, sample 5 at 5 / 9 ≈ 0.5556 falls in segment 3, from #f4cae4
                        ' to #e6f5c9, with t = 8 / 9 ≈ 0.8889. 244 - 14 × 0.8889 ≈ 231.6, 202 + 43
                        ' × 0.8889 ≈ 240.2 and 228 - 27 × 0.8889 = 204 give #e8f0cc.
                        pal.Add(ColorTranslator.FromHtml("#b3e2cd"))
                        pal.Add(ColorTranslator.FromHtml("#fdcdac"))
                        pal.Add(ColorTranslator.FromHtml("#cbd5e8"))
                        pal.Add(ColorTranslator.FromHtml("#f4cae4"))
                        pal.Add(ColorTranslator.FromHtml("#e6f5c9"))
                        pal.Add(ColorTranslator.FromHtml("#fff2ae"))
                        pal.Add(ColorTranslator.FromHtml("#f1e2cc"))
                        ' #cccccc, the eighth category, closes the list for n of 8 or more.
                        pal.Add(ColorTranslator.FromHtml("#cccccc"))
                    End If

                ' Each list extends the previous one by one entry, up to 9. n of 9 or more gets
                ' all nine.
                Case "qualSet1"
                    If n = 3 Then
                        ' These three open every list of this name, so categories 0 to 2 keep
                        ' these colours for n from 3 to 9.
                        pal.Add(ColorTranslator.FromHtml("#e41a1c"))
                        pal.Add(ColorTranslator.FromHtml("#377eb8"))
                        pal.Add(ColorTranslator.FromHtml("#4daf4a"))
                    ElseIf n = 4 Then
                        pal.Add(ColorTranslator.FromHtml("#e41a1c"))
                        pal.Add(ColorTranslator.FromHtml("#377eb8"))
                        pal.Add(ColorTranslator.FromHtml("#4daf4a"))
                        ' #984ea3 is appended as category 3.
                        pal.Add(ColorTranslator.FromHtml("#984ea3"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#e41a1c"))
                        pal.Add(ColorTranslator.FromHtml("#377eb8"))
                        pal.Add(ColorTranslator.FromHtml("#4daf4a"))
                        pal.Add(ColorTranslator.FromHtml("#984ea3"))
                        ' #ff7f00 is appended as category 4, and qualPaired uses the same colour
                        ' as its category 7.
                        pal.Add(ColorTranslator.FromHtml("#ff7f00"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#e41a1c"))
                        pal.Add(ColorTranslator.FromHtml("#377eb8"))
                        pal.Add(ColorTranslator.FromHtml("#4daf4a"))
                        pal.Add(ColorTranslator.FromHtml("#984ea3"))
                        pal.Add(ColorTranslator.FromHtml("#ff7f00"))
                        ' #ffff33 is appended as category 5. The same colour is entry 16 of the
                        ' hot ramp, written there in upper case, which FromHtml reads alike.
                        pal.Add(ColorTranslator.FromHtml("#ffff33"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#e41a1c"))
                        pal.Add(ColorTranslator.FromHtml("#377eb8"))
                        pal.Add(ColorTranslator.FromHtml("#4daf4a"))
                        pal.Add(ColorTranslator.FromHtml("#984ea3"))
                        pal.Add(ColorTranslator.FromHtml("#ff7f00"))
                        pal.Add(ColorTranslator.FromHtml("#ffff33"))
                        ' #a65628 is appended as category 6.
                        pal.Add(ColorTranslator.FromHtml("#a65628"))
                    ElseIf n = 8 Then
                        pal.Add(ColorTranslator.FromHtml("#e41a1c"))
                        pal.Add(ColorTranslator.FromHtml("#377eb8"))
                        pal.Add(ColorTranslator.FromHtml("#4daf4a"))
                        pal.Add(ColorTranslator.FromHtml("#984ea3"))
                        pal.Add(ColorTranslator.FromHtml("#ff7f00"))
                        pal.Add(ColorTranslator.FromHtml("#ffff33"))
                        pal.Add(ColorTranslator.FromHtml("#a65628"))
                        ' #f781bf is appended as category 7.
                        pal.Add(ColorTranslator.FromHtml("#f781bf"))
                    ElseIf n >= 9 Then
                        ' For n = 10, sample 1 blends #e41a1c toward #377eb8 with t ≈ 0.8889. 228
                        ' - 173 × 0.8889 ≈ 74.2, 26 + 100 × 0.8889 ≈ 114.9 and 28 + 156 × 0.8889 ≈
                        ' 166.7 give #4a73a7.
                        pal.Add(ColorTranslator.FromHtml("#e41a1c"))
                        pal.Add(ColorTranslator.FromHtml("#377eb8"))
                        pal.Add(ColorTranslator.FromHtml("#4daf4a"))
                        pal.Add(ColorTranslator.FromHtml("#984ea3"))
                        pal.Add(ColorTranslator.FromHtml("#ff7f00"))
                        pal.Add(ColorTranslator.FromHtml("#ffff33"))
                        pal.Add(ColorTranslator.FromHtml("#a65628"))
                        pal.Add(ColorTranslator.FromHtml("#f781bf"))
                        ' #999999, the ninth category, is also the last entry of the divRdGy n = 3
                        ' list.
                        pal.Add(ColorTranslator.FromHtml("#999999"))
                    End If

                ' Each list extends the previous one by one entry, up to 8. n of 8 or more gets
                ' all eight.
                Case "qualSet2"
                    If n = 3 Then
                        ' These three open every list of this name. #66c2a5 also appears in the
                        ' divSpectral lists from n = 8 on.
                        pal.Add(ColorTranslator.FromHtml("#66c2a5"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d62"))
                        pal.Add(ColorTranslator.FromHtml("#8da0cb"))
                    ElseIf n = 4 Then
                        pal.Add(ColorTranslator.FromHtml("#66c2a5"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d62"))
                        pal.Add(ColorTranslator.FromHtml("#8da0cb"))
                        ' #e78ac3 is appended as category 3.
                        pal.Add(ColorTranslator.FromHtml("#e78ac3"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#66c2a5"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d62"))
                        pal.Add(ColorTranslator.FromHtml("#8da0cb"))
                        pal.Add(ColorTranslator.FromHtml("#e78ac3"))
                        ' #a6d854 is appended as category 4.
                        pal.Add(ColorTranslator.FromHtml("#a6d854"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#66c2a5"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d62"))
                        pal.Add(ColorTranslator.FromHtml("#8da0cb"))
                        pal.Add(ColorTranslator.FromHtml("#e78ac3"))
                        pal.Add(ColorTranslator.FromHtml("#a6d854"))
                        ' #ffd92f is appended as category 5.
                        pal.Add(ColorTranslator.FromHtml("#ffd92f"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#66c2a5"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d62"))
                        pal.Add(ColorTranslator.FromHtml("#8da0cb"))
                        pal.Add(ColorTranslator.FromHtml("#e78ac3"))
                        pal.Add(ColorTranslator.FromHtml("#a6d854"))
                        pal.Add(ColorTranslator.FromHtml("#ffd92f"))
                        ' #e5c494 is appended as category 6.
                        pal.Add(ColorTranslator.FromHtml("#e5c494"))
                    ElseIf n >= 8 Then
                        ' For n = 9, sample 7 at 0.875 falls in segment 6, from #e5c494 to
                        ' #b3b3b3, with t = 0.125. 229 - 50 × 0.125 = 222.75, 196 - 17 × 0.125 ≈
                        ' 193.9 and 148 + 31 × 0.125 ≈ 151.9 give #dfc298.
                        pal.Add(ColorTranslator.FromHtml("#66c2a5"))
                        pal.Add(ColorTranslator.FromHtml("#fc8d62"))
                        pal.Add(ColorTranslator.FromHtml("#8da0cb"))
                        pal.Add(ColorTranslator.FromHtml("#e78ac3"))
                        pal.Add(ColorTranslator.FromHtml("#a6d854"))
                        pal.Add(ColorTranslator.FromHtml("#ffd92f"))
                        pal.Add(ColorTranslator.FromHtml("#e5c494"))
                        ' #b3b3b3 closes the list as the eighth category.
                        pal.Add(ColorTranslator.FromHtml("#b3b3b3"))
                    End If

                ' Each list extends the previous one by one entry, up to 12. n of 12 or more gets
                ' all twelve.
                Case "qualSet3"
                    If n = 3 Then
                        pal.Add(ColorTranslator.FromHtml("#8dd3c7"))
                        pal.Add(ColorTranslator.FromHtml("#ffffb3"))
                        pal.Add(ColorTranslator.FromHtml("#bebada"))
                    ElseIf n = 4 Then
                        pal.Add(ColorTranslator.FromHtml("#8dd3c7"))
                        pal.Add(ColorTranslator.FromHtml("#ffffb3"))
                        pal.Add(ColorTranslator.FromHtml("#bebada"))
                        pal.Add(ColorTranslator.FromHtml("#fb8072"))
                    ElseIf n = 5 Then
                        pal.Add(ColorTranslator.FromHtml("#8dd3c7"))
                        pal.Add(ColorTranslator.FromHtml("#ffffb3"))
                        pal.Add(ColorTranslator.FromHtml("#bebada"))
                        pal.Add(ColorTranslator.FromHtml("#fb8072"))
                        pal.Add(ColorTranslator.FromHtml("#80b1d3"))
                    ElseIf n = 6 Then
                        pal.Add(ColorTranslator.FromHtml("#8dd3c7"))
                        pal.Add(ColorTranslator.FromHtml("#ffffb3"))
                        pal.Add(ColorTranslator.FromHtml("#bebada"))
                        pal.Add(ColorTranslator.FromHtml("#fb8072"))
                        pal.Add(ColorTranslator.FromHtml("#80b1d3"))
                        pal.Add(ColorTranslator.FromHtml("#fdb462"))
                    ElseIf n = 7 Then
                        pal.Add(ColorTranslator.FromHtml("#8dd3c7"))
                        pal.Add(ColorTranslator.FromHtml("#ffffb3"))
                        pal.Add(ColorTranslator.FromHtml("#bebada"))
                        pal.Add(ColorTranslator.FromHtml("#fb8072"))
                        pal.Add(ColorTranslator.FromHtml("#80b1d3"))
                        pal.Add(ColorTranslator.FromHtml("#fdb462"))
                        pal.Add(ColorTranslator.FromHtml("#b3de69"))
                    ElseIf n = 8 Then
                        pal.Add(ColorTranslator.FromHtml("#8dd3c7"))
                        pal.Add(ColorTranslator.FromHtml("#ffffb3"))
                        pal.Add(ColorTranslator.FromHtml("#bebada"))
                        pal.Add(ColorTranslator.FromHtml("#fb8072"))
                        pal.Add(ColorTranslator.FromHtml("#80b1d3"))
                        pal.Add(ColorTranslator.FromHtml("#fdb462"))
                        pal.Add(ColorTranslator.FromHtml("#b3de69"))
                        pal.Add(ColorTranslator.FromHtml("#fccde5"))
                    ElseIf n = 9 Then
                        pal.Add(ColorTranslator.FromHtml("#8dd3c7"))
                        pal.Add(ColorTranslator.FromHtml("#ffffb3"))
                        pal.Add(ColorTranslator.FromHtml("#bebada"))
                        pal.Add(ColorTranslator.FromHtml("#fb8072"))
                        pal.Add(ColorTranslator.FromHtml("#80b1d3"))
                        pal.Add(ColorTranslator.FromHtml("#fdb462"))
                        pal.Add(ColorTranslator.FromHtml("#b3de69"))
                        pal.Add(ColorTranslator.FromHtml("#fccde5"))
                        pal.Add(ColorTranslator.FromHtml("#d9d9d9"))
                    ElseIf n = 10 Then
                        pal.Add(ColorTranslator.FromHtml("#8dd3c7"))
                        pal.Add(ColorTranslator.FromHtml("#ffffb3"))
                        pal.Add(ColorTranslator.FromHtml("#bebada"))
                        pal.Add(ColorTranslator.FromHtml("#fb8072"))
                        pal.Add(ColorTranslator.FromHtml("#80b1d3"))
                        pal.Add(ColorTranslator.FromHtml("#fdb462"))
                        pal.Add(ColorTranslator.FromHtml("#b3de69"))
                        pal.Add(ColorTranslator.FromHtml("#fccde5"))
                        pal.Add(ColorTranslator.FromHtml("#d9d9d9"))
                        pal.Add(ColorTranslator.FromHtml("#bc80bd"))
                    ElseIf n = 11 Then
                        pal.Add(ColorTranslator.FromHtml("#8dd3c7"))
                        pal.Add(ColorTranslator.FromHtml("#ffffb3"))
                        pal.Add(ColorTranslator.FromHtml("#bebada"))
                        pal.Add(ColorTranslator.FromHtml("#fb8072"))
                        pal.Add(ColorTranslator.FromHtml("#80b1d3"))
                        pal.Add(ColorTranslator.FromHtml("#fdb462"))
                        pal.Add(ColorTranslator.FromHtml("#b3de69"))
                        pal.Add(ColorTranslator.FromHtml("#fccde5"))
                        pal.Add(ColorTranslator.FromHtml("#d9d9d9"))
                        pal.Add(ColorTranslator.FromHtml("#bc80bd"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                    ElseIf n >= 12 Then
                        pal.Add(ColorTranslator.FromHtml("#8dd3c7"))
                        pal.Add(ColorTranslator.FromHtml("#ffffb3"))
                        pal.Add(ColorTranslator.FromHtml("#bebada"))
                        pal.Add(ColorTranslator.FromHtml("#fb8072"))
                        pal.Add(ColorTranslator.FromHtml("#80b1d3"))
                        pal.Add(ColorTranslator.FromHtml("#fdb462"))
                        pal.Add(ColorTranslator.FromHtml("#b3de69"))
                        pal.Add(ColorTranslator.FromHtml("#fccde5"))
                        pal.Add(ColorTranslator.FromHtml("#d9d9d9"))
                        pal.Add(ColorTranslator.FromHtml("#bc80bd"))
                        pal.Add(ColorTranslator.FromHtml("#ccebc5"))
                        pal.Add(ColorTranslator.FromHtml("#ffed6f"))
                    End If

                ' The remaining names ignore n while building. Each always defines one fixed list,
                ' 20 entries for every name except wysiwyg, which has 14, and the resampling step
                ' turns that list into the requested length. Only n = 20, or n = 14 for wysiwyg,
                ' returns the list exactly as defined.
                Case "cool"
                    pal.Add(ColorTranslator.FromHtml("#00FFFF"))
                    pal.Add(ColorTranslator.FromHtml("#0DF2FF"))
                    pal.Add(ColorTranslator.FromHtml("#19E6FF"))
                    pal.Add(ColorTranslator.FromHtml("#26D9FF"))
                    pal.Add(ColorTranslator.FromHtml("#33CCFF"))
                    pal.Add(ColorTranslator.FromHtml("#3FBFFF"))
                    pal.Add(ColorTranslator.FromHtml("#4CB3FF"))
                    pal.Add(ColorTranslator.FromHtml("#59A6FF"))
                    pal.Add(ColorTranslator.FromHtml("#6699FF"))
                    pal.Add(ColorTranslator.FromHtml("#738CFF"))
                    pal.Add(ColorTranslator.FromHtml("#7F7FFF"))
                    pal.Add(ColorTranslator.FromHtml("#8C73FF"))
                    pal.Add(ColorTranslator.FromHtml("#9966FF"))
                    pal.Add(ColorTranslator.FromHtml("#A659FF"))
                    pal.Add(ColorTranslator.FromHtml("#B24DFF"))
                    pal.Add(ColorTranslator.FromHtml("#BF3FFF"))
                    pal.Add(ColorTranslator.FromHtml("#CC33FF"))
                    pal.Add(ColorTranslator.FromHtml("#D926FF"))
                    pal.Add(ColorTranslator.FromHtml("#E619FF"))
                    pal.Add(ColorTranslator.FromHtml("#F20DFF"))

                ' 20 fixed entries, spaced 1 / 19 ≈ 0.05263 apart on the axis.
                Case "copper"
                    pal.Add(ColorTranslator.FromHtml("#000000"))
                    pal.Add(ColorTranslator.FromHtml("#100906"))
                    pal.Add(ColorTranslator.FromHtml("#1F130D"))
                    pal.Add(ColorTranslator.FromHtml("#301E13"))
                    pal.Add(ColorTranslator.FromHtml("#40281A"))
                    pal.Add(ColorTranslator.FromHtml("#50321F"))
                    pal.Add(ColorTranslator.FromHtml("#603C26"))
                    pal.Add(ColorTranslator.FromHtml("#70462D"))
                    pal.Add(ColorTranslator.FromHtml("#805033"))
                    pal.Add(ColorTranslator.FromHtml("#905A3A"))
                    pal.Add(ColorTranslator.FromHtml("#A06440"))
                    pal.Add(ColorTranslator.FromHtml("#B06E46"))
                    pal.Add(ColorTranslator.FromHtml("#C0784D"))
                    pal.Add(ColorTranslator.FromHtml("#D08253"))
                    pal.Add(ColorTranslator.FromHtml("#E08C5A"))
                    pal.Add(ColorTranslator.FromHtml("#F09660"))
                    pal.Add(ColorTranslator.FromHtml("#FFA066"))
                    pal.Add(ColorTranslator.FromHtml("#FFAA6D"))
                    pal.Add(ColorTranslator.FromHtml("#FFB473"))
                    pal.Add(ColorTranslator.FromHtml("#FFBE7A"))

                ' The entries come in runs of equal values. Blending two equal neighbours returns
                ' that same colour, so each run gives a flat band. Merging duplicates would change
                ' diff and move every sample.
                Case "gebco"
                    pal.Add(ColorTranslator.FromHtml("#00F0FF"))
                    pal.Add(ColorTranslator.FromHtml("#00F0FF"))
                    pal.Add(ColorTranslator.FromHtml("#00F0FF"))
                    pal.Add(ColorTranslator.FromHtml("#23FFFF"))
                    pal.Add(ColorTranslator.FromHtml("#23FFFF"))
                    pal.Add(ColorTranslator.FromHtml("#23FFFF"))
                    pal.Add(ColorTranslator.FromHtml("#5AFFFF"))
                    pal.Add(ColorTranslator.FromHtml("#5AFFFF"))
                    pal.Add(ColorTranslator.FromHtml("#5AFFFF"))
                    pal.Add(ColorTranslator.FromHtml("#8CFFE6"))
                    pal.Add(ColorTranslator.FromHtml("#8CFFE6"))
                    pal.Add(ColorTranslator.FromHtml("#8CFFE6"))
                    pal.Add(ColorTranslator.FromHtml("#A5FFD7"))
                    pal.Add(ColorTranslator.FromHtml("#A5FFD7"))
                    pal.Add(ColorTranslator.FromHtml("#A5FFD7"))
                    pal.Add(ColorTranslator.FromHtml("#C3FFD7"))
                    pal.Add(ColorTranslator.FromHtml("#C3FFD7"))
                    pal.Add(ColorTranslator.FromHtml("#C3FFD7"))
                    pal.Add(ColorTranslator.FromHtml("#D2FFD7"))
                    pal.Add(ColorTranslator.FromHtml("#E6FFF0"))

                ' The first two entries are equal, so lookUp values up to 1 / 19 ≈ 0.05263 all
                ' give that one colour. 20 entries in total.
                Case "globe"
                    pal.Add(ColorTranslator.FromHtml("#9900FF"))
                    pal.Add(ColorTranslator.FromHtml("#9900FF"))
                    pal.Add(ColorTranslator.FromHtml("#7722FF"))
                    pal.Add(ColorTranslator.FromHtml("#5544FF"))
                    pal.Add(ColorTranslator.FromHtml("#3366FF"))
                    pal.Add(ColorTranslator.FromHtml("#1188FF"))
                    pal.Add(ColorTranslator.FromHtml("#1BA4FF"))
                    pal.Add(ColorTranslator.FromHtml("#51BAFF"))
                    pal.Add(ColorTranslator.FromHtml("#86D0FF"))
                    pal.Add(ColorTranslator.FromHtml("#BCE6FF"))
                    pal.Add(ColorTranslator.FromHtml("#336600"))
                    pal.Add(ColorTranslator.FromHtml("#F3CA89"))
                    pal.Add(ColorTranslator.FromHtml("#D9A627"))
                    pal.Add(ColorTranslator.FromHtml("#A49019"))
                    pal.Add(ColorTranslator.FromHtml("#9F7B0D"))
                    pal.Add(ColorTranslator.FromHtml("#996600"))
                    pal.Add(ColorTranslator.FromHtml("#B27676"))
                    pal.Add(ColorTranslator.FromHtml("#C2B0B0"))
                    pal.Add(ColorTranslator.FromHtml("#E5E5E5"))
                    pal.Add(ColorTranslator.FromHtml("#FFFFFF"))

                ' 20 fixed entries. In the resampling worked example, n = 5 blends entries 3 and 4
                ' to #303030.
                Case "gray"
                    pal.Add(ColorTranslator.FromHtml("#000000"))
                    pal.Add(ColorTranslator.FromHtml("#0D0D0D"))
                    pal.Add(ColorTranslator.FromHtml("#191919"))
                    pal.Add(ColorTranslator.FromHtml("#262626"))
                    pal.Add(ColorTranslator.FromHtml("#333333"))
                    pal.Add(ColorTranslator.FromHtml("#3F3F3F"))
                    pal.Add(ColorTranslator.FromHtml("#4C4C4C"))
                    pal.Add(ColorTranslator.FromHtml("#595959"))
                    pal.Add(ColorTranslator.FromHtml("#666666"))
                    pal.Add(ColorTranslator.FromHtml("#737373"))
                    pal.Add(ColorTranslator.FromHtml("#7F7F7F"))
                    pal.Add(ColorTranslator.FromHtml("#8C8C8C"))
                    pal.Add(ColorTranslator.FromHtml("#999999"))
                    pal.Add(ColorTranslator.FromHtml("#A6A6A6"))
                    pal.Add(ColorTranslator.FromHtml("#B2B2B2"))
                    pal.Add(ColorTranslator.FromHtml("#BFBFBF"))
                    pal.Add(ColorTranslator.FromHtml("#CCCCCC"))
                    pal.Add(ColorTranslator.FromHtml("#D9D9D9"))
                    pal.Add(ColorTranslator.FromHtml("#E6E6E6"))
                    pal.Add(ColorTranslator.FromHtml("#F2F2F2"))

                ' 20 fixed entries. Resampling blends between neighbours, so any sample falls
                ' between two adjacent entries of this order.
                Case "haxby"
                    pal.Add(ColorTranslator.FromHtml("#090079"))
                    pal.Add(ColorTranslator.FromHtml("#280096"))
                    pal.Add(ColorTranslator.FromHtml("#0009C8"))
                    pal.Add(ColorTranslator.FromHtml("#0019D4"))
                    pal.Add(ColorTranslator.FromHtml("#1A66F0"))
                    pal.Add(ColorTranslator.FromHtml("#19AFFF"))
                    pal.Add(ColorTranslator.FromHtml("#32BEFF"))
                    pal.Add(ColorTranslator.FromHtml("#61E1F0"))
                    pal.Add(ColorTranslator.FromHtml("#6AECE1"))
                    pal.Add(ColorTranslator.FromHtml("#8AECAE"))
                    pal.Add(ColorTranslator.FromHtml("#CDFFA2"))
                    pal.Add(ColorTranslator.FromHtml("#DFF68D"))
                    pal.Add(ColorTranslator.FromHtml("#F8D768"))
                    pal.Add(ColorTranslator.FromHtml("#FFBD57"))
                    pal.Add(ColorTranslator.FromHtml("#F4754B"))
                    pal.Add(ColorTranslator.FromHtml("#FF5A5A"))
                    pal.Add(ColorTranslator.FromHtml("#FF7C7C"))
                    pal.Add(ColorTranslator.FromHtml("#F6B3AE"))
                    pal.Add(ColorTranslator.FromHtml("#FFC4C4"))
                    pal.Add(ColorTranslator.FromHtml("#FFECEC"))

                ' 20 fixed entries, spaced 1 / 19 apart.
                Case "hot"
                    pal.Add(ColorTranslator.FromHtml("#000000"))
                    pal.Add(ColorTranslator.FromHtml("#220000"))
                    pal.Add(ColorTranslator.FromHtml("#440000"))
                    pal.Add(ColorTranslator.FromHtml("#660000"))
                    pal.Add(ColorTranslator.FromHtml("#880000"))
                    pal.Add(ColorTranslator.FromHtml("#AA0000"))
                    pal.Add(ColorTranslator.FromHtml("#CC0000"))
                    pal.Add(ColorTranslator.FromHtml("#EE0000"))
                    pal.Add(ColorTranslator.FromHtml("#FF1100"))
                    pal.Add(ColorTranslator.FromHtml("#FF3300"))
                    pal.Add(ColorTranslator.FromHtml("#FF5500"))
                    pal.Add(ColorTranslator.FromHtml("#FF7700"))
                    pal.Add(ColorTranslator.FromHtml("#FF9900"))
                    pal.Add(ColorTranslator.FromHtml("#FFBB00"))
                    pal.Add(ColorTranslator.FromHtml("#FFDD00"))
                    pal.Add(ColorTranslator.FromHtml("#FFFF00"))
                    pal.Add(ColorTranslator.FromHtml("#FFFF33"))
                    pal.Add(ColorTranslator.FromHtml("#FFFF66"))
                    pal.Add(ColorTranslator.FromHtml("#FFFF99"))
                    pal.Add(ColorTranslator.FromHtml("#FFFFCC"))

                ' 20 fixed entries. A sample between entries 7 and 8 blends #00E5FF with #FFFFF2.
                Case "jet"
                    pal.Add(ColorTranslator.FromHtml("#00007F"))
                    pal.Add(ColorTranslator.FromHtml("#0000B2"))
                    pal.Add(ColorTranslator.FromHtml("#0000E5"))
                    pal.Add(ColorTranslator.FromHtml("#0019FF"))
                    pal.Add(ColorTranslator.FromHtml("#004DFF"))
                    pal.Add(ColorTranslator.FromHtml("#007FFF"))
                    pal.Add(ColorTranslator.FromHtml("#00B2FF"))
                    pal.Add(ColorTranslator.FromHtml("#00E5FF"))
                    pal.Add(ColorTranslator.FromHtml("#FFFFF2"))
                    pal.Add(ColorTranslator.FromHtml("#FFFFD9"))
                    pal.Add(ColorTranslator.FromHtml("#FFFFBF"))
                    pal.Add(ColorTranslator.FromHtml("#FFFFA5"))
                    pal.Add(ColorTranslator.FromHtml("#FFFF8C"))
                    pal.Add(ColorTranslator.FromHtml("#FFE500"))
                    pal.Add(ColorTranslator.FromHtml("#FFB300"))
                    pal.Add(ColorTranslator.FromHtml("#FF7F00"))
                    pal.Add(ColorTranslator.FromHtml("#FF4C00"))
                    pal.Add(ColorTranslator.FromHtml("#FF1900"))
                    pal.Add(ColorTranslator.FromHtml("#E50000"))
                    pal.Add(ColorTranslator.FromHtml("#B20000"))

                ' This list has equal adjacent pairs (#1F60FF, #2AFFFF, #FFFF54, #FF8A00), which
                ' give flat stretches when resampled. 20 entries in total.
                Case "no_green"
                    pal.Add(ColorTranslator.FromHtml("#1F60FF"))
                    pal.Add(ColorTranslator.FromHtml("#1F60FF"))
                    pal.Add(ColorTranslator.FromHtml("#1F9FFF"))
                    pal.Add(ColorTranslator.FromHtml("#1FBFFF"))
                    pal.Add(ColorTranslator.FromHtml("#00CFFF"))
                    pal.Add(ColorTranslator.FromHtml("#2AFFFF"))
                    pal.Add(ColorTranslator.FromHtml("#2AFFFF"))
                    pal.Add(ColorTranslator.FromHtml("#55FFFF"))
                    pal.Add(ColorTranslator.FromHtml("#7FFFFF"))
                    pal.Add(ColorTranslator.FromHtml("#AAFFFF"))
                    pal.Add(ColorTranslator.FromHtml("#FFFF54"))
                    pal.Add(ColorTranslator.FromHtml("#FFFF54"))
                    pal.Add(ColorTranslator.FromHtml("#FFF000"))
                    pal.Add(ColorTranslator.FromHtml("#FFBF00"))
                    pal.Add(ColorTranslator.FromHtml("#FFA800"))
                    pal.Add(ColorTranslator.FromHtml("#FF8A00"))
                    pal.Add(ColorTranslator.FromHtml("#FF8A00"))
                    pal.Add(ColorTranslator.FromHtml("#FF7000"))
                    pal.Add(ColorTranslator.FromHtml("#FF4D00"))
                    pal.Add(ColorTranslator.FromHtml("#FF0000"))

                ' 20 fixed entries, spaced 1 / 19 apart.
                Case "ocean"
                    pal.Add(ColorTranslator.FromHtml("#000000"))
                    pal.Add(ColorTranslator.FromHtml("#000209"))
                    pal.Add(ColorTranslator.FromHtml("#000413"))
                    pal.Add(ColorTranslator.FromHtml("#00061E"))
                    pal.Add(ColorTranslator.FromHtml("#000728"))
                    pal.Add(ColorTranslator.FromHtml("#000932"))
                    pal.Add(ColorTranslator.FromHtml("#002650"))
                    pal.Add(ColorTranslator.FromHtml("#00426E"))
                    pal.Add(ColorTranslator.FromHtml("#005E8C"))
                    pal.Add(ColorTranslator.FromHtml("#007AAA"))
                    pal.Add(ColorTranslator.FromHtml("#0096C8"))
                    pal.Add(ColorTranslator.FromHtml("#22A9C2"))
                    pal.Add(ColorTranslator.FromHtml("#45BCBB"))
                    pal.Add(ColorTranslator.FromHtml("#67CFB5"))
                    pal.Add(ColorTranslator.FromHtml("#8AE2AE"))
                    pal.Add(ColorTranslator.FromHtml("#ACF6A8"))
                    pal.Add(ColorTranslator.FromHtml("#BCF8B9"))
                    pal.Add(ColorTranslator.FromHtml("#CBF9CA"))
                    pal.Add(ColorTranslator.FromHtml("#DBFBDC"))
                    pal.Add(ColorTranslator.FromHtml("#EBFDED"))

                ' #FFFFFF is entry 10 of 0 to 19, so it sits at 10 / 19 ≈ 0.526 on the axis, not
                ' at 0.5. A lookUp of 0.5 lands halfway between entries 9 and 10.
                Case "polar"
                    pal.Add(ColorTranslator.FromHtml("#0000FF"))
                    pal.Add(ColorTranslator.FromHtml("#1919FF"))
                    pal.Add(ColorTranslator.FromHtml("#3333FF"))
                    pal.Add(ColorTranslator.FromHtml("#4C4CFF"))
                    pal.Add(ColorTranslator.FromHtml("#6666FF"))
                    pal.Add(ColorTranslator.FromHtml("#7F7FFF"))
                    pal.Add(ColorTranslator.FromHtml("#9999FF"))
                    pal.Add(ColorTranslator.FromHtml("#B2B2FF"))
                    pal.Add(ColorTranslator.FromHtml("#CCCCFF"))
                    pal.Add(ColorTranslator.FromHtml("#E6E6FF"))
                    pal.Add(ColorTranslator.FromHtml("#FFFFFF"))
                    pal.Add(ColorTranslator.FromHtml("#FFE5E5"))
                    pal.Add(ColorTranslator.FromHtml("#FFCCCC"))
                    pal.Add(ColorTranslator.FromHtml("#FFB2B2"))
                    pal.Add(ColorTranslator.FromHtml("#FF9999"))
                    pal.Add(ColorTranslator.FromHtml("#FF7F7F"))
                    pal.Add(ColorTranslator.FromHtml("#FF6666"))
                    pal.Add(ColorTranslator.FromHtml("#FF4C4C"))
                    pal.Add(ColorTranslator.FromHtml("#FF3333"))
                    pal.Add(ColorTranslator.FromHtml("#FF1A1A"))

                ' 20 fixed entries, spaced 1 / 19 apart.
                Case "rainbow"
                    pal.Add(ColorTranslator.FromHtml("#FF00FF"))
                    pal.Add(ColorTranslator.FromHtml("#BF00FF"))
                    pal.Add(ColorTranslator.FromHtml("#7F00FF"))
                    pal.Add(ColorTranslator.FromHtml("#3F00FF"))
                    pal.Add(ColorTranslator.FromHtml("#0000FF"))
                    pal.Add(ColorTranslator.FromHtml("#003FFF"))
                    pal.Add(ColorTranslator.FromHtml("#007FFF"))
                    pal.Add(ColorTranslator.FromHtml("#00BFFF"))
                    pal.Add(ColorTranslator.FromHtml("#00FFFF"))
                    pal.Add(ColorTranslator.FromHtml("#00FFBF"))
                    pal.Add(ColorTranslator.FromHtml("#00FF7F"))
                    pal.Add(ColorTranslator.FromHtml("#00FF3F"))
                    pal.Add(ColorTranslator.FromHtml("#00FF00"))
                    pal.Add(ColorTranslator.FromHtml("#3FFF00"))
                    pal.Add(ColorTranslator.FromHtml("#7FFF00"))
                    pal.Add(ColorTranslator.FromHtml("#BFFF00"))
                    pal.Add(ColorTranslator.FromHtml("#FFFF00"))
                    pal.Add(ColorTranslator.FromHtml("#FFBF00"))
                    pal.Add(ColorTranslator.FromHtml("#FF7F00"))
                    pal.Add(ColorTranslator.FromHtml("#FF3F00"))

                ' #FFFFFF is entry 10 of 0 to 19, at 10 / 19 ≈ 0.526 on the axis, so a lookUp of
                ' 0.5 falls halfway between entries 9 and 10.
                Case "red2green"
                    pal.Add(ColorTranslator.FromHtml("#FF0000"))
                    pal.Add(ColorTranslator.FromHtml("#FF1919"))
                    pal.Add(ColorTranslator.FromHtml("#FF3333"))
                    pal.Add(ColorTranslator.FromHtml("#FF4C4C"))
                    pal.Add(ColorTranslator.FromHtml("#FF6666"))
                    pal.Add(ColorTranslator.FromHtml("#FF7F7F"))
                    pal.Add(ColorTranslator.FromHtml("#FF9999"))
                    pal.Add(ColorTranslator.FromHtml("#FFB2B2"))
                    pal.Add(ColorTranslator.FromHtml("#FFCCCC"))
                    pal.Add(ColorTranslator.FromHtml("#FFE6E6"))
                    pal.Add(ColorTranslator.FromHtml("#FFFFFF"))
                    pal.Add(ColorTranslator.FromHtml("#E5FFE5"))
                    pal.Add(ColorTranslator.FromHtml("#CCFFCC"))
                    pal.Add(ColorTranslator.FromHtml("#B2FFB2"))
                    pal.Add(ColorTranslator.FromHtml("#99FF99"))
                    pal.Add(ColorTranslator.FromHtml("#7FFF7F"))
                    pal.Add(ColorTranslator.FromHtml("#66FF66"))
                    pal.Add(ColorTranslator.FromHtml("#4CFF4C"))
                    pal.Add(ColorTranslator.FromHtml("#33FF33"))
                    pal.Add(ColorTranslator.FromHtml("#1AFF1A"))

                ' 20 fixed entries. A sample between entries 9 and 10 blends #DBFBDC with #467832.
                Case "relief"
                    pal.Add(ColorTranslator.FromHtml("#000000"))
                    pal.Add(ColorTranslator.FromHtml("#000413"))
                    pal.Add(ColorTranslator.FromHtml("#000728"))
                    pal.Add(ColorTranslator.FromHtml("#002650"))
                    pal.Add(ColorTranslator.FromHtml("#005E8C"))
                    pal.Add(ColorTranslator.FromHtml("#0096C8"))
                    pal.Add(ColorTranslator.FromHtml("#45BCBB"))
                    pal.Add(ColorTranslator.FromHtml("#8AE2AE"))
                    pal.Add(ColorTranslator.FromHtml("#BCF8B9"))
                    pal.Add(ColorTranslator.FromHtml("#DBFBDC"))
                    pal.Add(ColorTranslator.FromHtml("#467832"))
                    pal.Add(ColorTranslator.FromHtml("#887438"))
                    pal.Add(ColorTranslator.FromHtml("#B19D48"))
                    pal.Add(ColorTranslator.FromHtml("#DBC758"))
                    pal.Add(ColorTranslator.FromHtml("#FAE769"))
                    pal.Add(ColorTranslator.FromHtml("#FAEB7E"))
                    pal.Add(ColorTranslator.FromHtml("#FCED93"))
                    pal.Add(ColorTranslator.FromHtml("#FCF1A7"))
                    pal.Add(ColorTranslator.FromHtml("#FCF6C1"))
                    pal.Add(ColorTranslator.FromHtml("#FDFAE0"))

                ' 20 fixed entries, spaced 1 / 19 apart.
                Case "sealand"
                    pal.Add(ColorTranslator.FromHtml("#8C66FF"))
                    pal.Add(ColorTranslator.FromHtml("#6A66FF"))
                    pal.Add(ColorTranslator.FromHtml("#6684FF"))
                    pal.Add(ColorTranslator.FromHtml("#66A7FF"))
                    pal.Add(ColorTranslator.FromHtml("#66CAFF"))
                    pal.Add(ColorTranslator.FromHtml("#66ECFF"))
                    pal.Add(ColorTranslator.FromHtml("#66FFF0"))
                    pal.Add(ColorTranslator.FromHtml("#66FFCE"))
                    pal.Add(ColorTranslator.FromHtml("#66FFAB"))
                    pal.Add(ColorTranslator.FromHtml("#66FF88"))
                    pal.Add(ColorTranslator.FromHtml("#66FF66"))
                    pal.Add(ColorTranslator.FromHtml("#88FF66"))
                    pal.Add(ColorTranslator.FromHtml("#ABFF66"))
                    pal.Add(ColorTranslator.FromHtml("#CEFF66"))
                    pal.Add(ColorTranslator.FromHtml("#FFEEA6"))
                    pal.Add(ColorTranslator.FromHtml("#FFD3A6"))
                    pal.Add(ColorTranslator.FromHtml("#FFB8A6"))
                    pal.Add(ColorTranslator.FromHtml("#FFAAB0"))
                    pal.Add(ColorTranslator.FromHtml("#FFB5CB"))
                    pal.Add(ColorTranslator.FromHtml("#FFC0E1"))

                ' Entries 9, 10 and 11 are all #FFFF00, so lookUp values from 9 / 19 ≈ 0.474 to 11
                ' / 19 ≈ 0.579 all give that colour.
                Case "seis"
                    pal.Add(ColorTranslator.FromHtml("#AA0000"))
                    pal.Add(ColorTranslator.FromHtml("#D00000"))
                    pal.Add(ColorTranslator.FromHtml("#F70000"))
                    pal.Add(ColorTranslator.FromHtml("#FF1D00"))
                    pal.Add(ColorTranslator.FromHtml("#FF4400"))
                    pal.Add(ColorTranslator.FromHtml("#FF6A00"))
                    pal.Add(ColorTranslator.FromHtml("#FF9000"))
                    pal.Add(ColorTranslator.FromHtml("#FFB700"))
                    pal.Add(ColorTranslator.FromHtml("#FFDD00"))
                    pal.Add(ColorTranslator.FromHtml("#FFFF00"))
                    pal.Add(ColorTranslator.FromHtml("#FFFF00"))
                    pal.Add(ColorTranslator.FromHtml("#FFFF00"))
                    pal.Add(ColorTranslator.FromHtml("#BDFF0C"))
                    pal.Add(ColorTranslator.FromHtml("#73FF1A"))
                    pal.Add(ColorTranslator.FromHtml("#3FFA36"))
                    pal.Add(ColorTranslator.FromHtml("#16F45A"))
                    pal.Add(ColorTranslator.FromHtml("#00D08B"))
                    pal.Add(ColorTranslator.FromHtml("#0087CD"))
                    pal.Add(ColorTranslator.FromHtml("#0048FA"))
                    pal.Add(ColorTranslator.FromHtml("#0024E3"))

                ' #000000 is entry 10 of 0 to 19, at 10 / 19 ≈ 0.526 on the axis.
                Case "split"
                    pal.Add(ColorTranslator.FromHtml("#7F7FFF"))
                    pal.Add(ColorTranslator.FromHtml("#6666E6"))
                    pal.Add(ColorTranslator.FromHtml("#4D4DCC"))
                    pal.Add(ColorTranslator.FromHtml("#3333B3"))
                    pal.Add(ColorTranslator.FromHtml("#1A1A99"))
                    pal.Add(ColorTranslator.FromHtml("#00007F"))
                    pal.Add(ColorTranslator.FromHtml("#000066"))
                    pal.Add(ColorTranslator.FromHtml("#00004D"))
                    pal.Add(ColorTranslator.FromHtml("#000033"))
                    pal.Add(ColorTranslator.FromHtml("#00001A"))
                    pal.Add(ColorTranslator.FromHtml("#000000"))
                    pal.Add(ColorTranslator.FromHtml("#1A0000"))
                    pal.Add(ColorTranslator.FromHtml("#330000"))
                    pal.Add(ColorTranslator.FromHtml("#4D0000"))
                    pal.Add(ColorTranslator.FromHtml("#660000"))
                    pal.Add(ColorTranslator.FromHtml("#7F0000"))
                    pal.Add(ColorTranslator.FromHtml("#991A1A"))
                    pal.Add(ColorTranslator.FromHtml("#B33333"))
                    pal.Add(ColorTranslator.FromHtml("#CC4D4D"))
                    pal.Add(ColorTranslator.FromHtml("#E66666"))

                ' 20 fixed entries, spaced 1 / 19 apart.
                Case "topo"
                    pal.Add(ColorTranslator.FromHtml("#C977D9"))
                    pal.Add(ColorTranslator.FromHtml("#A18AE6"))
                    pal.Add(ColorTranslator.FromHtml("#8AA2E6"))
                    pal.Add(ColorTranslator.FromHtml("#8BD1E7"))
                    pal.Add(ColorTranslator.FromHtml("#8AF3CF"))
                    pal.Add(ColorTranslator.FromHtml("#85F38E"))
                    pal.Add(ColorTranslator.FromHtml("#BDF385"))
                    pal.Add(ColorTranslator.FromHtml("#EDE485"))
                    pal.Add(ColorTranslator.FromHtml("#F0B086"))
                    pal.Add(ColorTranslator.FromHtml("#DE9F8B"))
                    pal.Add(ColorTranslator.FromHtml("#74A3B3"))
                    pal.Add(ColorTranslator.FromHtml("#99CC70"))
                    pal.Add(ColorTranslator.FromHtml("#DCD68E"))
                    pal.Add(ColorTranslator.FromHtml("#EDDFAD"))
                    pal.Add(ColorTranslator.FromHtml("#F7E8CA"))
                    pal.Add(ColorTranslator.FromHtml("#FFF9F3"))
                    pal.Add(ColorTranslator.FromHtml("#FFF9F6"))
                    pal.Add(ColorTranslator.FromHtml("#FFFBF9"))
                    pal.Add(ColorTranslator.FromHtml("#FFFCFA"))
                    pal.Add(ColorTranslator.FromHtml("#FFFEFD"))

                ' Only 14 entries, so diff is 1 / 13 ≈ 0.07692, and n = 14 returns them unchanged
                ' while n = 20 is resampled.
                Case "wysiwyg"
                    pal.Add(ColorTranslator.FromHtml("#3F003F"))
                    pal.Add(ColorTranslator.FromHtml("#003FFF"))
                    pal.Add(ColorTranslator.FromHtml("#00A0FF"))
                    pal.Add(ColorTranslator.FromHtml("#3FBFFF"))
                    pal.Add(ColorTranslator.FromHtml("#40E0FF"))
                    pal.Add(ColorTranslator.FromHtml("#3FFFBF"))
                    pal.Add(ColorTranslator.FromHtml("#3FFF3F"))
                    pal.Add(ColorTranslator.FromHtml("#7FFF3F"))
                    pal.Add(ColorTranslator.FromHtml("#BFFF3F"))
                    pal.Add(ColorTranslator.FromHtml("#FFE040"))
                    pal.Add(ColorTranslator.FromHtml("#FF6040"))
                    pal.Add(ColorTranslator.FromHtml("#FF1F40"))
                    pal.Add(ColorTranslator.FromHtml("#FF60C0"))
                    pal.Add(ColorTranslator.FromHtml("#FFA0FF"))

            End Select

            '-----------------------------------------------------------------
            'interpolate between defined colours if their number differs from n (used to produce continuous colour palettes)
            '-----------------------------------------------------------------
            If pal.Count <> n Then
                ' The resampled result is built in a separate list so that pal keeps the defined
                ' colours for indexed reads throughout the loop.
                Dim palNew As New List(Of Color)

                ' low and hi bound the segment currently being tested against lookUp.
                Dim low, hi, diff As Double
                ' This is the spacing of the defined colours on the 0-to-1 axis; colour k sits at
                ' k * diff. Examples: a 9-colour list gives 1 / 8 = 0.125, a 20-colour ramp gives
                ' 1 / 19 ≈ 0.05263, and the 14-colour wysiwyg list gives 1 / 13 ≈ 0.07692. The
                ' division is done in Double, so an empty pal yields -1 here rather than an
                ' exception.
                diff = 1 / (pal.Count - 1)
                ' This is the step between the n requested samples. n is an Integer and "/" divides
                ' as Double, so n = 1 gives positive infinity. lookUp for i = 0 then becomes NaN,
                ' which equals neither 0 nor 1 and fails every range test, so palNew is returned
                ' empty.
                Dim diffNew As Double = 1 / (n - 1)

                ' lookUp runs from 0 to 1 in steps of 1 / (n - 1). i = 0 lands on the first end and
                ' i = n - 1 on the last, and both ends are copied rather than blended. An n below 1
                ' skips the loop entirely, and an empty list is returned.
                For i = 0 To n - 1
                    ' This is the position of the sample on the 0-to-1 axis. Example: n = 5 gives
                    ' 0, 0.25, 0.5, 0.75 and 1.
                    Dim lookUp As Double = diffNew * i
                    ' The first sample is the first defined colour, unchanged. When pal is empty,
                    ' this read throws ArgumentOutOfRangeException, which ends in the error
                    ' message box and a Nothing result.
                    If lookUp = 0 Then
                        palNew.Add(pal(0))
                    ElseIf lookUp = 1 Then
                        ' At exactly 1 the last defined colour is copied, so the end of the ramp
                        ' is never a blend.
                        palNew.Add(pal(pal.Count - 1))
                    Else

                        ' Segments are searched in order. There are only pal.Count - 1 segments,
                        ' so j stops at pal.Count - 2 and pal(j + 1) stays in range.
                        For j = 0 To pal.Count - 2
                            ' Segment j runs from colour j at low to colour j + 1 at hi.
                            low = diff * j
                            hi = diff * (j + 1)

                            ' Both bounds are inclusive, so a lookUp on a shared boundary matches
                            ' the lower segment first, and Exit For stops there. The blend factor
                            ' is then 1, and the result is colour j + 1 itself. "And" evaluates
                            ' both comparisons, which does no harm here because neither comparison
                            ' has side effects.
                            If lookUp >= low And lookUp <= hi Then
                                ' The channel values are read into Integer so that differences
                                ' such as R2 - R1 can go negative when the second colour is darker
                                ' in that channel.
                                Dim A1, R1, G1, B1, A2, R2, G2, B2 As Integer
                                A1 = pal(j).A
                                R1 = pal(j).R
                                G1 = pal(j).G
                                B1 = pal(j).B
                                A2 = pal(j + 1).A
                                R2 = pal(j + 1).R
                                G2 = pal(j + 1).G
                                B2 = pal(j + 1).B
                                ' Linear blend with t = (lookUp - low) / (hi - low). Because t
                                ' lies between 0 and 1, each channel stays between its two end
                                ' values and so within the 0 to 255 that Color.FromArgb accepts.
                                ' Worked example for "gray" with n = 6: lookUp 0.2 falls in
                                ' segment j = 3, which runs from 0.15789 to 0.21053, between
                                ' #262626 and #333333. Then t = (0.2 - 0.15789) / 0.05263 = 0.8,
                                ' and each channel is 38 + (51 - 38) * 0.8 = 48.4. CInt makes that
                                ' 48, which gives #303030.
                                Dim r As Integer = CInt(R1 + (R2 - R1) * ((lookUp - (diff * j)) / ((diff) * (j + 1) - (diff) * (j))))
                                Dim g As Integer = CInt(G1 + (G2 - G1) * ((lookUp - (diff * j)) / ((diff) * (j + 1) - (diff) * (j))))
                                Dim b As Integer = CInt(B1 + (B2 - B1) * ((lookUp - (diff * j)) / ((diff) * (j + 1) - (diff) * (j))))
                                ' Alpha follows the same blend. Every colour above comes from a
                                ' six-digit "#" code, so A1 and A2 are both 255, and a is always
                                ' 255.
                                Dim a As Integer = CInt(A1 + (A2 - A1) * ((lookUp - (diff * j)) / ((diff) * (j + 1) - (diff) * (j))))
                                ' Color.FromArgb takes alpha first, then red, green and blue. CInt
                                ' rounds halves to the even integer, so 48.5 becomes 48 and 49.5
                                ' becomes 50.
                                palNew.Add(Color.FromArgb(a, r, g, b))
                                ' The loop stops at the first matching segment, so each sample
                                ' adds exactly one colour.
                                Exit For
                            End If
                        Next
                    End If
                Next

                ' This returns the resampled palette. Example for a 9-colour list with n = 13:
                ' diff = 0.125 and diffNew ≈ 0.08333. i = 1 falls in segment 0 with t ≈ 0.667, a
                ' blend two thirds of the way from the first defined colour to the second.
                Return palNew

                '---------------------------------------------------
                'if generated number of colours is equal to n return palette without interpolation
                '---------------------------------------------------
            Else
                ' The list is returned as built when its length already equals n. Examples: n = 9
                ' with a "seq" name, n = 11 with a "div" name, or n = 20 with a 20-entry ramp.
                Return pal
            End If
        Catch ex As Exception
            ' Any exception from building or resampling ends here. Its message is shown in a
            ' Windows Forms error box, and execution then continues to Return Nothing.
            MessageBox.Show(ex.Message, "Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try

        ' This is reached only after an exception, because both successful paths return inside the
        ' Try.
        Return Nothing
    End Function

#End Region

End Class
