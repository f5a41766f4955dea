' Transliterates Greek text into Latin letters in one left-to-right pass over the input string.
' Each character goes through a single Select Case on the letter. The vowels α, ε, η and ο and the
' consonants γ and μ look one or two characters ahead, and when they write a two-letter group they
' advance the loop index so the second letter is skipped. All output is appended to one string.
' After each pass, a length check copies any character that no branch wrote. Two flags carry
' position state across passes: one is true only on the first index and the other is set on the
' last index.
Partial Public Class frmRegistration_RegisterStudent
    Inherits Form

    ''' <summary>
    ''' Converts Greek text to Latin letters, one character or letter pair at a time, and keeps the
    ''' case of each letter. g_st must not be Nothing, because its Length is read before any check.
    ''' The function has no As clause, so callers receive the result as an Object holding a String.
    ''' </summary>
    Public Function GreekToRoman(ByVal g_st As String)
        ' Output buffer, grown by string concatenation with one append per letter or letter group.
        ' Each append builds a new string, so the cost rises with the square of the input length
        ' on long texts.
        Dim roman_st As String = ""
        Dim greek_vowels_stress() As String = {"Α", "α", "'Α", "ά", "ΑΙ", "Αι", "αΙ", "αι", "ΆΙ", "Άι", "άΙ", "άι"}
        Dim roman_vowels() As String = {"A", "a", "A", "a"}
        ' The only reader of this start-of-text flag is the μ branch. It is cleared after index 0
        ' whether or not that index held a letter, so a text that begins with a space gets no
        ' leading-B rule. For example, " μπα" becomes " mpa".
        Dim start As Boolean = True

        ' Once set, this is never reset, because nothing follows the last index. The alpha,
        ' epsilon, eta, omicron, gamma and mu branches test it before they read g_st(ii + 1).
        Dim end_b As Boolean = False

        Dim prev_ch As Char = Nothing

        ' The loop bound is evaluated once, and the branches below add 1 to ii when they consume a
        ' two-letter pair, so Next then moves past the second letter. For example, "αι" is read as
        ' one pass that writes "ai" and skips the ι.
        For ii = 0 To g_st.Length - 1
            ' Output length before this character, used by the fallback below to tell whether any
            ' branch wrote something.
            Dim st_0_length As Integer = roman_st.Length
            ' Marks the last character so the branches below never read g_st(ii + 1) beyond the
            ' end of the string.
            If ii = g_st.Length - 1 Then
                end_b = True
            End If
            ' Read again on every pass from ii, which a letter-group branch may have advanced.
            ' After a pair, the next pass therefore starts at the letter after that pair.
            Dim ch As Char = g_st(ii)
            ' Matching is by exact character, so every accented and unaccented form must be listed
            ' in a Case. A Latin A, a digit or a separate combining accent mark matches no Case
            ' and falls through to the copy at the end of the pass.
            Select Case ch
                ' Alpha with or without tonos. The accent never reaches the output, so "Άννα"
                ' becomes "Anna": Ά is followed by ν, which is neither ι nor υ, so a plain "A" is
                ' written.
                Case "Α", "Ά", "ά", "α"
                    ' OrElse short-circuits, so on the last character the lookahead comparisons
                    ' are never evaluated. Reaching Else therefore guarantees that a next
                    ' character exists.
                    If end_b = True _
                    OrElse (g_st(ii + 1) <> "Ι" _
                    And g_st(ii + 1) <> "ι" _
                    And g_st(ii + 1) <> "Ί" _
                    And g_st(ii + 1) <> "ί" _
                    And g_st(ii + 1) <> "Υ" _
                    And g_st(ii + 1) <> "υ" _
                    And g_st(ii + 1) <> "Ύ" _
                    And g_st(ii + 1) <> "ύ" _
                    And g_st(ii + 1) <> "Ϋ" _
                    And g_st(ii + 1) <> "ϋ" _
                    And g_st(ii + 1) <> "΅Υ" _
                    And g_st(ii + 1) <> "ΰ") Then
                        ' A lone alpha, or an alpha not followed by ι or υ, maps to A or a and
                        ' keeps its own case.
                        Select Case ch
                            Case "Α", "Ά"
                                roman_st = roman_st & "A"
                        End Select
                        ' The two Select Case blocks split alpha by case. Exactly one of them
                        ' appends for any alpha that reaches this path.
                        Select Case ch
                            Case "ά", "α"
                                roman_st = roman_st & "a"
                        End Select
                    Else
                        ' Alpha plus iota forms a pair. Each half keeps its own case, so "ΑΙ"
                        ' gives "AI", "Αι" gives "Ai" and "αι" gives "ai". Ϊ and ϊ are not in this
                        ' list, so an alpha followed by ϊ is written letter by letter.
                        If (g_st(ii + 1) = "Ι" _
                        Or g_st(ii + 1) = "ι" _
                        Or g_st(ii + 1) = "Ί" _
                        Or g_st(ii + 1) = "ί") Then
                            ' The outer test already requires one of the four iota forms, and the
                            ' four If blocks below cover every pairing of alpha case with iota
                            ' case. One of them therefore always matches and the iota is always
                            ' consumed.
                            Dim is_doubleLetter As Boolean = False
                            If (ch = "Α" Or ch = "Ά") And (g_st(ii + 1) = "Ι" Or g_st(ii + 1) = "Ί") Then
                                roman_st = roman_st & "AI"
                                is_doubleLetter = True
                            End If
                            If (ch = "Α" Or ch = "Ά") And (g_st(ii + 1) = "ι" Or g_st(ii + 1) = "ί") Then
                                roman_st = roman_st & "Ai"
                                is_doubleLetter = True
                            End If
                            If (ch = "ά" Or ch = "α") And (g_st(ii + 1) = "Ι" Or g_st(ii + 1) = "Ί") Then
                                roman_st = roman_st & "aI"
                                is_doubleLetter = True
                            End If
                            If (ch = "ά" Or ch = "α") And (g_st(ii + 1) = "ι" Or g_st(ii + 1) = "ί") Then
                                roman_st = roman_st & "ai"
                                is_doubleLetter = True
                            End If

                            ' Consumes the iota so it is not written a second time by the iota
                            ' case.
                            If is_doubleLetter = True Then
                                ii = ii + 1
                            End If
                        End If
                        ' Runs only when the character at ii + 1 exists and is not the last one. A
                        ' υ in the final position is handled by the block further down.
                        If (ii + 1) <> g_st.Length - 1 And (ii + 1) <= g_st.Length - 1 Then
                            ' The comparison character, the letter after the υ, is upper-cased and
                            ' stripped of diacritics, so the sets below only need to list unaccented
                            ' capitals.
                            Dim first_ch_nostress As Char = My.Forms.frmSelectTeacher.RemoveDiacritics(UCase(g_st(ii + 2)))
                            ' Voiced consonants and vowels. When this set matches and the next
                            ' letter is a υ, the pair is written with V, as in AV or av.
                            If first_ch_nostress = "Β" _
                            Or first_ch_nostress = "Γ" _
                            Or first_ch_nostress = "Δ" _
                            Or first_ch_nostress = "Ζ" _
                            Or first_ch_nostress = "Λ" _
                            Or first_ch_nostress = "Μ" _
                            Or first_ch_nostress = "Ν" _
                            Or first_ch_nostress = "Ρ" _
                            Or first_ch_nostress = "Α" _
                            Or first_ch_nostress = "Ε" _
                            Or first_ch_nostress = "Η" _
                            Or first_ch_nostress = "Ι" _
                            Or first_ch_nostress = "Ο" _
                            Or first_ch_nostress = "Υ" _
                            Or first_ch_nostress = "Ω" Then
                                ' Worked example: in "αυλή" the letter after υ is λ, which is in
                                ' the voiced set. This block writes "av" and consumes the υ, then
                                ' λ gives "l" and the final ή gives "i", so the result is "avli".
                                If g_st(ii + 1) = "Υ" _
                                Or g_st(ii + 1) = "υ" _
                                Or g_st(ii + 1) = "Ύ" _
                                Or g_st(ii + 1) = "ύ" _
                                Or g_st(ii + 1) = "Ϋ" _
                                Or g_st(ii + 1) = "ϋ" _
                                Or g_st(ii + 1) = "΅Υ" _
                                Or g_st(ii + 1) = "ΰ" Then
                                    ' The four If blocks cover both cases of alpha and both cases
                                    ' of upsilon, so a υ that reached this point is always written
                                    ' together with the alpha.
                                    Dim is_doubleLetter As Boolean = False
                                    ' Each half of the pair keeps its own case: capital alpha
                                    ' gives A and capital upsilon gives V.
                                    If (ch = "Α" Or ch = "Ά") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "AV"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "Α" Or ch = "Ά") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "Av"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "ά" Or ch = "α") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "aV"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "ά" Or ch = "α") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "av"
                                        is_doubleLetter = True
                                    End If

                                    If is_doubleLetter = True Then
                                        ii = ii + 1
                                    End If
                                End If
                            End If
                            ' Voiceless consonants. When this set matches and the next letter is a
                            ' υ, the pair is written with F instead of V.
                            If first_ch_nostress = "Θ" _
                            Or first_ch_nostress = "Κ" _
                            Or first_ch_nostress = "Ξ" _
                            Or first_ch_nostress = "Π" _
                            Or first_ch_nostress = "Σ" _
                            Or first_ch_nostress = "Τ" _
                            Or first_ch_nostress = "Φ" _
                            Or first_ch_nostress = "Χ" _
                            Or first_ch_nostress = "Ψ" Then
                                ' Worked example: in "αυτό" the letter after υ is τ, which is in
                                ' the voiceless set. This block writes "af" and consumes the υ,
                                ' then τ gives "t" and ό gives "o", so the result is "afto".
                                If g_st(ii + 1) = "Υ" _
                                Or g_st(ii + 1) = "υ" _
                                Or g_st(ii + 1) = "Ύ" _
                                Or g_st(ii + 1) = "ύ" _
                                Or g_st(ii + 1) = "Ϋ" _
                                Or g_st(ii + 1) = "ϋ" _
                                Or g_st(ii + 1) = "΅Υ" _
                                Or g_st(ii + 1) = "ΰ" Then
                                    Dim is_doubleLetter As Boolean = False
                                    If (ch = "Α" Or ch = "Ά") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "AF"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "Α" Or ch = "Ά") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "Af"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "ά" Or ch = "α") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "aF"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "ά" Or ch = "α") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "af"
                                        is_doubleLetter = True
                                    End If

                                    If is_doubleLetter = True Then
                                        ii = ii + 1
                                    End If
                                End If
                            End If
                        End If
                        ' Runs when the υ is the last character of the text, and writes the pair
                        ' with F. For example, "αυ" becomes "af".
                        If (ii + 1) = g_st.Length - 1 And (ii + 1) <= g_st.Length - 1 Then
                            If g_st(ii + 1) = "Υ" _
                            Or g_st(ii + 1) = "υ" _
                            Or g_st(ii + 1) = "Ύ" _
                            Or g_st(ii + 1) = "ύ" _
                            Or g_st(ii + 1) = "Ϋ" _
                            Or g_st(ii + 1) = "ϋ" _
                            Or g_st(ii + 1) = "΅Υ" _
                            Or g_st(ii + 1) = "ΰ" Then
                                Dim is_doubleLetter As Boolean = False
                                If (ch = "Α" Or ch = "Ά") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                    roman_st = roman_st & "AF"
                                    is_doubleLetter = True
                                End If
                                If (ch = "Α" Or ch = "Ά") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                    roman_st = roman_st & "Af"
                                    is_doubleLetter = True
                                End If
                                If (ch = "ά" Or ch = "α") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                    roman_st = roman_st & "aF"
                                    is_doubleLetter = True
                                End If
                                If (ch = "ά" Or ch = "α") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                    roman_st = roman_st & "af"
                                    is_doubleLetter = True
                                End If

                                ' Consumes the final υ, so the loop ends without writing it as Y.
                                If is_doubleLetter = True Then
                                    ii = ii + 1
                                End If
                            End If
                        End If
                    End If
                ' Beta always maps to V or v. In this function a Latin B comes only from the μπ
                ' rule at the very start of the text.
                Case "Β", "β"
                    Select Case ch
                        Case "Β"
                            roman_st = roman_st & "V"
                    End Select
                    Select Case ch
                        Case "β"
                            roman_st = roman_st & "v"
                    End Select
                ' Gamma as the last character has no following letter to pair with, so it is
                ' written as G or g.
                Case "Γ", "γ"
                    If end_b = True Then
                        Select Case ch
                            Case "Γ"
                                roman_st = roman_st & "G"
                        End Select
                        Select Case ch
                            Case "γ"
                                roman_st = roman_st & "g"
                        End Select
                    Else
                        ' The following letter is stripped of diacritics and keeps its case, which
                        ' the pairs below follow (γγ gives ng, Γκ gives Gk).
                        Dim next_ch_nostress As Char = My.Forms.frmSelectTeacher.RemoveDiacritics(g_st(ii + 1))

                        ' Gamma is written alone only when the next letter is not one of γ, κ, ξ
                        ' or χ. Otherwise one of the blocks below writes the pair and consumes the
                        ' second letter.
                        If next_ch_nostress <> "Γ" _
                        And next_ch_nostress <> "γ" _
                        And next_ch_nostress <> "Κ" _
                        And next_ch_nostress <> "κ" _
                        And next_ch_nostress <> "Ξ" _
                        And next_ch_nostress <> "ξ" _
                        And next_ch_nostress <> "Χ" _
                        And next_ch_nostress <> "χ" Then
                            Select Case ch
                                Case "Γ"
                                    roman_st = roman_st & "G"
                            End Select
                            Select Case ch
                                Case "γ"
                                    roman_st = roman_st & "g"
                            End Select
                        End If
                        ' A double gamma is written as NG.
                        If next_ch_nostress = "Γ" _
                        Or next_ch_nostress = "γ" Then
                            ' Worked example: "Αγγελική" gives "A", then "ng" for γγ with the
                            ' second γ consumed, then "e", "l", "i", "k", "i". The result is
                            ' "Angeliki".
                            Dim is_doubleLetter As Boolean = False
                            If ch = "Γ" And next_ch_nostress = "Γ" Then
                                roman_st = roman_st & "NG"
                                is_doubleLetter = True
                            End If
                            If ch = "Γ" And next_ch_nostress = "γ" Then
                                roman_st = roman_st & "Ng"
                                is_doubleLetter = True
                            End If
                            If ch = "γ" And next_ch_nostress = "Γ" Then
                                roman_st = roman_st & "nG"
                                is_doubleLetter = True
                            End If
                            If ch = "γ" And next_ch_nostress = "γ" Then
                                roman_st = roman_st & "ng"
                                is_doubleLetter = True
                            End If

                            If is_doubleLetter = True Then
                                ii = ii + 1
                            End If
                        End If
                        ' Gamma plus kappa is written as GK, so "ΓΚ" becomes "GK".
                        If next_ch_nostress = "Κ" _
                        Or next_ch_nostress = "κ" Then
                            Dim is_doubleLetter As Boolean = False
                            If ch = "Γ" And next_ch_nostress = "Κ" Then
                                roman_st = roman_st & "GK"
                                is_doubleLetter = True
                            End If
                            If ch = "Γ" And next_ch_nostress = "κ" Then
                                roman_st = roman_st & "Gk"
                                is_doubleLetter = True
                            End If
                            If ch = "γ" And next_ch_nostress = "Κ" Then
                                roman_st = roman_st & "gK"
                                is_doubleLetter = True
                            End If
                            If ch = "γ" And next_ch_nostress = "κ" Then
                                roman_st = roman_st & "gk"
                                is_doubleLetter = True
                            End If

                            If is_doubleLetter = True Then
                                ii = ii + 1
                            End If
                        End If
                        ' Gamma plus xi is written as NX.
                        If next_ch_nostress = "Ξ" _
                        Or next_ch_nostress = "ξ" Then
                            ' Worked example: in "Σφίγξ" the γ at index 3 sees ξ next and writes
                            ' "nx", consuming the ξ. The result is "Sfinx".
                            Dim is_doubleLetter As Boolean = False
                            If ch = "Γ" And next_ch_nostress = "Ξ" Then
                                roman_st = roman_st & "NX"
                                is_doubleLetter = True
                            End If
                            If ch = "Γ" And next_ch_nostress = "ξ" Then
                                roman_st = roman_st & "Nx"
                                is_doubleLetter = True
                            End If
                            If ch = "γ" And next_ch_nostress = "Ξ" Then
                                roman_st = roman_st & "nX"
                                is_doubleLetter = True
                            End If
                            If ch = "γ" And next_ch_nostress = "ξ" Then
                                roman_st = roman_st & "nx"
                                is_doubleLetter = True
                            End If

                            If is_doubleLetter = True Then
                                ii = ii + 1
                            End If
                        End If
                        ' Gamma plus chi is written as NCH, keeping the two letters of the chi
                        ' together.
                        If next_ch_nostress = "Χ" _
                        Or next_ch_nostress = "χ" Then
                            ' Worked example: "έγχρωμο" gives "e", then "nch" for γχ, then "r",
                            ' "o", "m", "o", so the result is "enchromo".
                            Dim is_doubleLetter As Boolean = False
                            If ch = "Γ" And next_ch_nostress = "Χ" Then
                                roman_st = roman_st & "NCH"
                                is_doubleLetter = True
                            End If
                            If ch = "Γ" And next_ch_nostress = "χ" Then
                                roman_st = roman_st & "Nch"
                                is_doubleLetter = True
                            End If
                            If ch = "γ" And next_ch_nostress = "Χ" Then
                                roman_st = roman_st & "nCH"
                                is_doubleLetter = True
                            End If
                            If ch = "γ" And next_ch_nostress = "χ" Then
                                roman_st = roman_st & "nch"
                                is_doubleLetter = True
                            End If

                            If is_doubleLetter = True Then
                                ii = ii + 1
                            End If
                        End If
                    End If
                ' Delta always maps to D or d. The ν branch has no pairing rule, so ντ is written
                ' letter by letter as "nt".
                Case "Δ", "δ"
                    Select Case ch
                        Case "Δ"
                            roman_st = roman_st & "D"
                    End Select
                    Select Case ch
                        Case "δ"
                            roman_st = roman_st & "d"
                    End Select
                ' Epsilon follows the same rules as alpha. It forms EI with ι, EV with υ before a
                ' voiced letter, and EF with υ before a voiceless letter or at the end of the
                ' text.
                Case "Ε", "Έ", "έ", "ε"
                    If end_b = True _
                    OrElse (g_st(ii + 1) <> "Ι" _
                    And g_st(ii + 1) <> "ι" _
                    And g_st(ii + 1) <> "Ί" _
                    And g_st(ii + 1) <> "ί" _
                    And g_st(ii + 1) <> "Υ" _
                    And g_st(ii + 1) <> "υ" _
                    And g_st(ii + 1) <> "Ύ" _
                    And g_st(ii + 1) <> "ύ" _
                    And g_st(ii + 1) <> "Ϋ" _
                    And g_st(ii + 1) <> "ϋ" _
                    And g_st(ii + 1) <> "΅Υ" _
                    And g_st(ii + 1) <> "ΰ") Then
                        ' Worked example: "Ελένη" becomes "Eleni". Ε is followed by λ and έ by ν,
                        ' so neither forms a pair, and the final η takes the end-of-text path to
                        ' "i".
                        Select Case ch
                            Case "Ε", "Έ"
                                roman_st = roman_st & "E"
                        End Select
                        Select Case ch
                            Case "έ", "ε"
                                roman_st = roman_st & "e"
                        End Select
                    Else
                        ' Each half of the pair keeps its own case, as with alpha.
                        If (g_st(ii + 1) = "Ι" _
                        Or g_st(ii + 1) = "ι" _
                        Or g_st(ii + 1) = "Ί" _
                        Or g_st(ii + 1) = "ί") Then
                            ' Worked example: "Ειρήνη" writes "Ei" for the first two letters and
                            ' consumes the ι. The υ checks that follow find ρ, not an upsilon, at
                            ' the next position, so they write nothing, and the rest gives "rini".
                            ' The result is "Eirini".
                            Dim is_doubleLetter As Boolean = False
                            If (ch = "Ε" Or ch = "Έ") And (g_st(ii + 1) = "Ι" Or g_st(ii + 1) = "Ί") Then
                                roman_st = roman_st & "EI"
                                is_doubleLetter = True
                            End If
                            If (ch = "Ε" Or ch = "Έ") And (g_st(ii + 1) = "ι" Or g_st(ii + 1) = "ί") Then
                                roman_st = roman_st & "Ei"
                                is_doubleLetter = True
                            End If
                            If (ch = "έ" Or ch = "ε") And (g_st(ii + 1) = "Ι" Or g_st(ii + 1) = "Ί") Then
                                roman_st = roman_st & "eI"
                                is_doubleLetter = True
                            End If
                            If (ch = "έ" Or ch = "ε") And (g_st(ii + 1) = "ι" Or g_st(ii + 1) = "ί") Then
                                roman_st = roman_st & "ei"
                                is_doubleLetter = True
                            End If

                            If is_doubleLetter = True Then
                                ii = ii + 1
                            End If
                        End If
                        ' Same position rule as for alpha: the character at ii + 1 must exist and
                        ' must not be the last one.
                        If (ii + 1) <> g_st.Length - 1 And (ii + 1) <= g_st.Length - 1 Then
                            Dim first_ch_nostress As Char = My.Forms.frmSelectTeacher.RemoveDiacritics(UCase(g_st(ii + 2)))
                            If first_ch_nostress = "Β" _
                            Or first_ch_nostress = "Γ" _
                            Or first_ch_nostress = "Δ" _
                            Or first_ch_nostress = "Ζ" _
                            Or first_ch_nostress = "Λ" _
                            Or first_ch_nostress = "Μ" _
                            Or first_ch_nostress = "Ν" _
                            Or first_ch_nostress = "Ρ" _
                            Or first_ch_nostress = "Α" _
                            Or first_ch_nostress = "Ε" _
                            Or first_ch_nostress = "Η" _
                            Or first_ch_nostress = "Ι" _
                            Or first_ch_nostress = "Ο" _
                            Or first_ch_nostress = "Υ" _
                            Or first_ch_nostress = "Ω" Then
                                If g_st(ii + 1) = "Υ" _
                                Or g_st(ii + 1) = "υ" _
                                Or g_st(ii + 1) = "Ύ" _
                                Or g_st(ii + 1) = "ύ" _
                                Or g_st(ii + 1) = "Ϋ" _
                                Or g_st(ii + 1) = "ϋ" _
                                Or g_st(ii + 1) = "΅Υ" _
                                Or g_st(ii + 1) = "ΰ" Then
                                    Dim is_doubleLetter As Boolean = False
                                    ' Worked example: in "Ευάγγελος" the letter after υ is ά.
                                    ' Upper-cased and stripped of its accent it becomes Α, which
                                    ' is in the voiced set, so "Ev" is written. The rest gives
                                    ' "angelos", for a result of "Evangelos".
                                    If (ch = "Ε" Or ch = "Έ") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "EV"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "Ε" Or ch = "Έ") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "Ev"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "έ" Or ch = "ε") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "eV"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "έ" Or ch = "ε") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "ev"
                                        is_doubleLetter = True
                                    End If

                                    If is_doubleLetter = True Then
                                        ii = ii + 1
                                    End If
                                End If
                            End If
                            If first_ch_nostress = "Θ" _
                            Or first_ch_nostress = "Κ" _
                            Or first_ch_nostress = "Ξ" _
                            Or first_ch_nostress = "Π" _
                            Or first_ch_nostress = "Σ" _
                            Or first_ch_nostress = "Τ" _
                            Or first_ch_nostress = "Φ" _
                            Or first_ch_nostress = "Χ" _
                            Or first_ch_nostress = "Ψ" Then
                                If g_st(ii + 1) = "Υ" _
                                Or g_st(ii + 1) = "υ" _
                                Or g_st(ii + 1) = "Ύ" _
                                Or g_st(ii + 1) = "ύ" _
                                Or g_st(ii + 1) = "Ϋ" _
                                Or g_st(ii + 1) = "ϋ" _
                                Or g_st(ii + 1) = "΅Υ" _
                                Or g_st(ii + 1) = "ΰ" Then
                                    Dim is_doubleLetter As Boolean = False
                                    ' Worked example: in "Ευθυμία" the letter after υ is θ, which
                                    ' is voiceless, so "Ef" is written. θ then gives "th", and the
                                    ' second υ has no vowel before it to pair with, so it stands
                                    ' alone as "y". The result is "Efthymia".
                                    If (ch = "Ε" Or ch = "Έ") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "EF"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "Ε" Or ch = "Έ") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "Ef"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "έ" Or ch = "ε") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "eF"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "έ" Or ch = "ε") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "ef"
                                        is_doubleLetter = True
                                    End If

                                    If is_doubleLetter = True Then
                                        ii = ii + 1
                                    End If
                                End If
                            End If
                        End If
                        ' A final epsilon-upsilon pair is written with F. For example, "ευ"
                        ' becomes "ef".
                        If (ii + 1) = g_st.Length - 1 And (ii + 1) <= g_st.Length - 1 Then
                            If g_st(ii + 1) = "Υ" _
                            Or g_st(ii + 1) = "υ" _
                            Or g_st(ii + 1) = "Ύ" _
                            Or g_st(ii + 1) = "ύ" _
                            Or g_st(ii + 1) = "Ϋ" _
                            Or g_st(ii + 1) = "ϋ" _
                            Or g_st(ii + 1) = "΅Υ" _
                            Or g_st(ii + 1) = "ΰ" Then
                                Dim is_doubleLetter As Boolean = False
                                If (ch = "Ε" Or ch = "Έ") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                    roman_st = roman_st & "EF"
                                    is_doubleLetter = True
                                End If
                                If (ch = "Ε" Or ch = "Έ") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                    roman_st = roman_st & "Ef"
                                    is_doubleLetter = True
                                End If
                                If (ch = "έ" Or ch = "ε") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                    roman_st = roman_st & "eF"
                                    is_doubleLetter = True
                                End If
                                If (ch = "έ" Or ch = "ε") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                    roman_st = roman_st & "ef"
                                    is_doubleLetter = True
                                End If

                                If is_doubleLetter = True Then
                                    ii = ii + 1
                                End If
                            End If
                        End If
                    End If
                Case "Ζ", "ζ"
                    Select Case ch
                        Case "Ζ"
                            roman_st = roman_st & "Z"
                    End Select
                    Select Case ch
                        Case "ζ"
                            roman_st = roman_st & "z"
                    End Select
                ' Eta checks only for a following upsilon and has no iota pair. For example, "ηι"
                ' is written letter by letter as "ii".
                Case "Η", "Ή", "ή", "η"
                    If end_b = True _
                    OrElse (g_st(ii + 1) <> "Υ" _
                    And g_st(ii + 1) <> "υ" _
                    And g_st(ii + 1) <> "Ύ" _
                    And g_st(ii + 1) <> "ύ" _
                    And g_st(ii + 1) <> "Ϋ" _
                    And g_st(ii + 1) <> "ϋ" _
                    And g_st(ii + 1) <> "΅Υ" _
                    And g_st(ii + 1) <> "ΰ") Then
                        Select Case ch
                            Case "Η", "Ή"
                                roman_st = roman_st & "I"
                        End Select
                        Select Case ch
                            Case "ή", "η"
                                roman_st = roman_st & "i"
                        End Select
                    Else
                        ' No bounds check is needed here beyond this one: the Else branch is
                        ' reached only when a next character exists.
                        If ii + 1 <> g_st.Length - 1 Then
                            Dim first_ch_nostress As Char = My.Forms.frmSelectTeacher.RemoveDiacritics(UCase(g_st(ii + 2)))
                            If first_ch_nostress = "Β" _
                            Or first_ch_nostress = "Γ" _
                            Or first_ch_nostress = "Δ" _
                            Or first_ch_nostress = "Ζ" _
                            Or first_ch_nostress = "Λ" _
                            Or first_ch_nostress = "Μ" _
                            Or first_ch_nostress = "Ν" _
                            Or first_ch_nostress = "Ρ" _
                            Or first_ch_nostress = "Α" _
                            Or first_ch_nostress = "Ε" _
                            Or first_ch_nostress = "Η" _
                            Or first_ch_nostress = "Ι" _
                            Or first_ch_nostress = "Ο" _
                            Or first_ch_nostress = "Υ" _
                            Or first_ch_nostress = "Ω" Then
                                If g_st(ii + 1) = "Υ" _
                                Or g_st(ii + 1) = "υ" _
                                Or g_st(ii + 1) = "Ύ" _
                                Or g_st(ii + 1) = "ύ" _
                                Or g_st(ii + 1) = "Ϋ" _
                                Or g_st(ii + 1) = "ϋ" _
                                Or g_st(ii + 1) = "΅Υ" _
                                Or g_st(ii + 1) = "ΰ" Then
                                    ' Same case handling as for alpha and epsilon. The upsilon
                                    ' becomes V and is consumed when the letter after it is in the
                                    ' voiced set.
                                    Dim is_doubleLetter As Boolean = False
                                    If (ch = "Η" Or ch = "Ή") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "IV"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "Η" Or ch = "Ή") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "Iv"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "ή" Or ch = "η") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "iV"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "ή" Or ch = "η") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "iv"
                                        is_doubleLetter = True
                                    End If

                                    If is_doubleLetter = True Then
                                        ii = ii + 1
                                    End If
                                End If
                            End If
                            If first_ch_nostress = "Θ" _
                            Or first_ch_nostress = "Κ" _
                            Or first_ch_nostress = "Ξ" _
                            Or first_ch_nostress = "Π" _
                            Or first_ch_nostress = "Σ" _
                            Or first_ch_nostress = "Τ" _
                            Or first_ch_nostress = "Φ" _
                            Or first_ch_nostress = "Χ" _
                            Or first_ch_nostress = "Ψ" Then
                                If g_st(ii + 1) = "Υ" _
                                Or g_st(ii + 1) = "υ" _
                                Or g_st(ii + 1) = "Ύ" _
                                Or g_st(ii + 1) = "ύ" _
                                Or g_st(ii + 1) = "Ϋ" _
                                Or g_st(ii + 1) = "ϋ" _
                                Or g_st(ii + 1) = "΅Υ" _
                                Or g_st(ii + 1) = "ΰ" Then
                                    ' When the letter after the upsilon is voiceless, eta and
                                    ' upsilon are written with F, each half keeping its own case.
                                    Dim is_doubleLetter As Boolean = False
                                    If (ch = "Η" Or ch = "Ή") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "IF"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "Η" Or ch = "Ή") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "If"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "ή" Or ch = "η") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                        roman_st = roman_st & "iF"
                                        is_doubleLetter = True
                                    End If
                                    If (ch = "ή" Or ch = "η") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                        roman_st = roman_st & "if"
                                        is_doubleLetter = True
                                    End If

                                    If is_doubleLetter = True Then
                                        ii = ii + 1
                                    End If
                                End If
                            End If
                        End If
                        ' A final eta-upsilon pair is written with F. For example, "ηυ" becomes
                        ' "if".
                        If (ii + 1) = g_st.Length - 1 And (ii + 1) <= g_st.Length - 1 Then
                            If g_st(ii + 1) = "Υ" _
                            Or g_st(ii + 1) = "υ" _
                            Or g_st(ii + 1) = "Ύ" _
                            Or g_st(ii + 1) = "ύ" _
                            Or g_st(ii + 1) = "Ϋ" _
                            Or g_st(ii + 1) = "ϋ" _
                            Or g_st(ii + 1) = "΅Υ" _
                            Or g_st(ii + 1) = "ΰ" Then
                                Dim is_doubleLetter As Boolean = False
                                If (ch = "Η" Or ch = "Ή") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                    roman_st = roman_st & "IF"
                                    is_doubleLetter = True
                                End If
                                If (ch = "Η" Or ch = "Ή") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                    roman_st = roman_st & "If"
                                    is_doubleLetter = True
                                End If
                                If (ch = "ή" Or ch = "η") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                    roman_st = roman_st & "iF"
                                    is_doubleLetter = True
                                End If
                                If (ch = "ή" Or ch = "η") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                    roman_st = roman_st & "if"
                                    is_doubleLetter = True
                                End If

                                If is_doubleLetter = True Then
                                    ii = ii + 1
                                End If
                            End If
                        End If
                    End If
                ' A capital theta is written as two capitals, so a title-case name starting with Θ
                ' begins with "TH".
                Case "Θ", "θ"
                    Select Case ch
                        Case "Θ"
                            roman_st = roman_st & "TH"
                    End Select
                    Select Case ch
                        Case "θ"
                            roman_st = roman_st & "th"
                    End Select
                Case "Ι", "ι", "Ί", "Ϊ", "ί", "ϊ", "ΐ"
                    Select Case ch
                        Case "Ι", "Ί", "Ϊ"
                            roman_st = roman_st & "I"
                    End Select
                    Select Case ch
                        Case "ι", "ί", "ϊ", "ΐ"
                            roman_st = roman_st & "i"
                    End Select
                ' Kappa always maps to K or k. Only the γ branch, which runs on the letter before,
                ' can fold a kappa into a pair.
                Case "Κ", "κ"
                    Select Case ch
                        Case "Κ"
                            roman_st = roman_st & "K"
                    End Select
                    Select Case ch
                        Case "κ"
                            roman_st = roman_st & "k"
                    End Select
                Case "Λ", "λ"
                    Select Case ch
                        Case "Λ"
                            roman_st = roman_st & "L"
                    End Select
                    Select Case ch
                        Case "λ"
                            roman_st = roman_st & "l"
                    End Select
                ' Mu becomes part of a pair only before π. As the last character, or before any
                ' other letter, it maps to M or m.
                Case "Μ", "μ"
                    If end_b = True Then
                        Select Case ch
                            Case "Μ"
                                roman_st = roman_st & "M"
                        End Select
                        Select Case ch
                            Case "μ"
                                roman_st = roman_st & "m"
                        End Select
                    Else
                        ' Any letter other than π, including a second μ, sends mu down the
                        ' single-letter path. For example, "μμ" becomes "mm".
                        If g_st(ii + 1) <> "Π" _
                        And g_st(ii + 1) <> "π" Then
                            Select Case ch
                                Case "Μ"
                                    roman_st = roman_st & "M"
                            End Select
                            Select Case ch
                                Case "μ"
                                    roman_st = roman_st & "m"
                            End Select
                        Else
                            ' The μπ pair is handled only when π is not the last character of the
                            ' text.
                            If ii + 1 <> g_st.Length - 1 Then
                                ' The letter after mu is compared exactly, with no diacritic
                                ' removal. The two If blocks below test Π and π separately, and at
                                ' most one of them can match.
                                Dim next_ch As Char = g_st(ii + 1)
                                If next_ch = "Π" Then
                                    ' start is True only for the first character, so μπ becomes B
                                    ' or b only at the very beginning of the text. Anywhere else
                                    ' it is written as MP with each letter keeping its case. For
                                    ' example, "μπα" becomes "ba" and "αμπα" becomes "ampa".
                                    If start = False Then
                                        Dim is_doubleLetter As Boolean = False
                                        ' Worked example: in "ΛΑΜΠΡΟΣ" the Μ at index 2 has start
                                        ' False and the Π is not the last letter, so "MP" is
                                        ' written and the Π is consumed. The result is "LAMPROS".
                                        If ch = "Μ" Then
                                            roman_st = roman_st & "MP"
                                            is_doubleLetter = True
                                        End If
                                        If ch = "μ" Then
                                            roman_st = roman_st & "mP"
                                            is_doubleLetter = True
                                        End If

                                        If is_doubleLetter = True Then
                                            ii = ii + 1
                                        End If
                                    Else
                                        ' At the start of the text, μπ is written as a single B or
                                        ' b and both letters are consumed.
                                        Dim is_doubleLetter As Boolean = False

                                        If ch = "Μ" Then
                                            roman_st = roman_st & "B"
                                            is_doubleLetter = True
                                        End If
                                        If ch = "μ" Then
                                            roman_st = roman_st & "b"
                                            is_doubleLetter = True
                                        End If

                                        If is_doubleLetter = True Then
                                            ii = ii + 1
                                        End If
                                    End If
                                End If
                                ' Lower-case π after mu. The case of the output follows the mu, so
                                ' "Μπ" in the middle of the text gives "Mp".
                                If next_ch = "π" Then
                                    ' Worked example: "Μπάμπης" is at the start of the text at
                                    ' index 0, so Μπ becomes "B". The later μπ at index 3 has
                                    ' start False and gives "mp". The result is "Bampis".
                                    If start = False Then
                                        Dim is_doubleLetter As Boolean = False

                                        If ch = "Μ" Then
                                            roman_st = roman_st & "Mp"
                                            is_doubleLetter = True
                                        End If
                                        If ch = "μ" Then
                                            roman_st = roman_st & "mp"
                                            is_doubleLetter = True
                                        End If

                                        If is_doubleLetter = True Then
                                            ii = ii + 1
                                        End If
                                    Else
                                        Dim is_doubleLetter As Boolean = False
                                        If ch = "Μ" Then
                                            roman_st = roman_st & "B"
                                            is_doubleLetter = True
                                        End If
                                        If ch = "μ" Then
                                            roman_st = roman_st & "b"
                                            is_doubleLetter = True
                                        End If

                                        If is_doubleLetter = True Then
                                            ii = ii + 1
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Case "Ν", "ν"
                    Select Case ch
                        Case "Ν"
                            roman_st = roman_st & "N"
                    End Select
                    Select Case ch
                        Case "ν"
                            roman_st = roman_st & "n"
                    End Select
                ' Xi maps to a single X or x, not to a two-letter group.
                Case "Ξ", "ξ"
                    Select Case ch
                        Case "Ξ"
                            roman_st = roman_st & "X"
                    End Select
                    Select Case ch
                        Case "ξ"
                            roman_st = roman_st & "x"
                    End Select
                ' Omicron forms a pair only with υ, giving OU or ou. On its own it maps to O or o.
                Case "Ο", "Ό", "ό", "ο"
                    If end_b = True _
                    OrElse (g_st(ii + 1) <> "Υ" _
                    And g_st(ii + 1) <> "υ" _
                    And g_st(ii + 1) <> "Ύ" _
                    And g_st(ii + 1) <> "ύ" _
                    And g_st(ii + 1) <> "Ϋ" _
                    And g_st(ii + 1) <> "ϋ" _
                    And g_st(ii + 1) <> "΅Υ" _
                    And g_st(ii + 1) <> "ΰ") Then
                        Select Case ch
                            Case "Ο", "Ό"
                                roman_st = roman_st & "O"
                        End Select
                        Select Case ch
                            Case "ό", "ο"
                                roman_st = roman_st & "o"
                        End Select
                    Else
                        ' This Else is reached only when the next letter is an upsilon form, so
                        ' the test below always passes and the upsilon is always consumed.
                        Dim is_doubleLetter As Boolean = False
                        If (g_st(ii + 1) = "Υ" _
                        Or g_st(ii + 1) = "υ" _
                        Or g_st(ii + 1) = "Ύ" _
                        Or g_st(ii + 1) = "ύ" _
                        Or g_st(ii + 1) = "Ϋ" _
                        Or g_st(ii + 1) = "ϋ" _
                        Or g_st(ii + 1) = "΅Υ" _
                        Or g_st(ii + 1) = "ΰ") Then
                            ' Each half of the pair keeps its own case, so "Ου" gives "Ou" and
                            ' "ΟΥ" gives "OU".
                            If (ch = "Ο" Or ch = "Ό") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                ' Worked example: "Ουρανία" writes "Ou" for the first two letters,
                                ' then "r", "a", "n", "i", "a", giving "Ourania".
                                roman_st = roman_st & "OU"
                                is_doubleLetter = True
                            End If
                            If (ch = "Ο" Or ch = "Ό") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                roman_st = roman_st & "Ou"
                                is_doubleLetter = True
                            End If
                            If (ch = "ό" Or ch = "ο") And (g_st(ii + 1) = "Υ" Or g_st(ii + 1) = "Ύ" Or g_st(ii + 1) = "Ϋ" Or g_st(ii + 1) = "΅Υ") Then
                                roman_st = roman_st & "oU"
                                is_doubleLetter = True
                            End If
                            If (ch = "ό" Or ch = "ο") And (g_st(ii + 1) = "υ" Or g_st(ii + 1) = "ύ" Or g_st(ii + 1) = "ϋ" Or g_st(ii + 1) = "ΰ") Then
                                roman_st = roman_st & "ou"
                                is_doubleLetter = True
                            End If
                        End If

                        ' Consumes the upsilon so it is not written again as Y.
                        If is_doubleLetter = True Then
                            ii = ii + 1
                        End If
                    End If
                ' Pi on its own maps to P or p. Only the μ branch, which runs on the letter
                ' before, can fold a pi into a pair or into B.
                Case "Π", "π"
                    Select Case ch
                        Case "Π"
                            roman_st = roman_st & "P"
                    End Select
                    Select Case ch
                        Case "π"
                            roman_st = roman_st & "p"
                    End Select
                ' Rho maps to R or r wherever it appears in the text. There is no special rule for
                ' an initial or doubled rho.
                Case "Ρ", "ρ"
                    Select Case ch
                        Case "Ρ"
                            roman_st = roman_st & "R"
                    End Select
                    Select Case ch
                        Case "ρ"
                            roman_st = roman_st & "r"
                    End Select
                ' Both the medial and the final form of sigma map to s.
                Case "Σ", "σ", "ς"
                    Select Case ch
                        Case "Σ"
                            roman_st = roman_st & "S"
                    End Select
                    Select Case ch
                        Case "σ", "ς"
                            roman_st = roman_st & "s"
                    End Select
                ' Tau always maps to T or t. Only the υ pairing rules look at it, as the letter
                ' that selects F.
                Case "Τ", "τ"
                    Select Case ch
                        Case "Τ"
                            roman_st = roman_st & "T"
                    End Select
                    Select Case ch
                        Case "τ"
                            roman_st = roman_st & "t"
                    End Select
                ' A upsilon that no preceding vowel consumed stands alone and maps to Y or y.
                Case "Υ", "Ύ", "Ϋ", "΅Υ", "υ", "ύ", "ϋ", "ΰ"
                    Select Case ch
                        Case "Υ", "Ύ", "Ϋ", "΅Υ"
                            roman_st = roman_st & "Y"
                    End Select
                    Select Case ch
                        Case "υ", "ύ", "ϋ", "ΰ"
                            roman_st = roman_st & "y"
                    End Select
                ' Phi maps to a single F or f, the same letter the υ pairs use before voiceless
                ' letters and at the end of the text.
                Case "Φ", "φ"
                    Select Case ch
                        Case "Φ"
                            roman_st = roman_st & "F"
                    End Select
                    Select Case ch
                        Case "φ"
                            roman_st = roman_st & "f"
                    End Select
                ' A capital chi is written as two capitals, "CH".
                Case "Χ", "χ"
                    Select Case ch
                        Case "Χ"
                            roman_st = roman_st & "CH"
                    End Select
                    Select Case ch
                        Case "χ"
                            roman_st = roman_st & "ch"
                    End Select
                ' A capital psi is written as two capitals, "PS".
                Case "Ψ", "ψ"
                    Select Case ch
                        Case "Ψ"
                            roman_st = roman_st & "PS"
                    End Select
                    Select Case ch
                        Case "ψ"
                            roman_st = roman_st & "ps"
                    End Select
                ' Omega maps to the same letter as omicron, O or o.
                Case "Ω", "Ώ", "ω", "ώ"
                    Select Case ch
                        Case "Ω", "Ώ"
                            roman_st = roman_st & "O"
                    End Select
                    Select Case ch
                        Case "ω", "ώ"
                            roman_st = roman_st & "o"
                    End Select

            End Select

            ' This is the fallback for every character no branch handled: if nothing was appended
            ' in this pass, the original character is copied unchanged. It works by comparing
            ' lengths, so any branch that writes output must append at least one character.
            If st_0_length = roman_st.Length Then
                ' The character is appended as it is, so spaces, digits, punctuation and Latin
                ' letters pass through. For example, "Α-1" becomes "A-1".
                roman_st = roman_st & ch
            End If

            prev_ch = ch
            ' Cleared after the first pass, so start-of-text rules such as μπ to B apply only at
            ' index 0.
            start = False
        Next

        ' Every pass appends at least one character, so this is true only for an empty input,
        ' which is returned as given.
        If roman_st = "" Then
            roman_st = g_st
        End If

        ' The output length can differ from the input length in both directions. θ, χ and ψ each
        ' grow to two letters, and a leading μπ shrinks to one, so positions in the result do not
        ' line up with positions in g_st.
        Return roman_st
    End Function

End Class
