Option Strict Off
Option Explicit On

''' <summary>
''' Packs and unpacks base sequences held as byte arrays, four bases per byte. Only the four values
''' d65, d67, d71 and d84 are accepted. Each counts as a base-4 digit 0, 1, 2 and 3 in that order.
''' The first base of a group is the most significant digit.
''' </summary>
Module mStrUtilNuc
    ' Byte codes of the bases A, C, G and T.
    Public Const d65 As Byte = 65, d67 As Byte = 67, d71 As Byte = 71, d84 As Byte = 84
    ''' <summary>
    ''' Packs NucByte into OutByte, one byte per group of four; a last group of one to three bases
    ''' is filled up with d65, which UnpackNuc cuts off again by the true length. Each byte is
    ''' first*64 + second*16 + third*4 + fourth, using the digit values above. Example: the group
    ''' d67, d71, d84, d65 has digits 1, 2, 3, 0 and packs to 64 + 32 + 12 + 0 = 108. Returns False
    ''' as soon as a read byte is not one of the four accepted values, and True otherwise. NucByte
    ''' needs at least iSeqLen entries for the reads to stay in range.
    ''' </summary>
    Public Function PackNuc(ByVal NucByte() As Byte, ByVal iSeqLen As Integer, ByRef OutByte() As Byte) As Boolean

        ' iPosOri indexes NucByte and does two jobs: it first walks the padding slots and then
        ' marks the start of each four-base group. The For statement of the packing loop resets it
        ' to 0, so nothing from the padding loop carries over. iPosPacked indexes OutByte. It is
        ' set to 0 just before the packing loop and is the only index used for writes.
        Dim iPosOri, iPosPacked As Integer

        ' OutByte is replaced by a new zero-filled array, so whatever the caller held in it is
        ' gone whether packing succeeds or not. A part group takes a byte too: iSeqLen 10 gives
        ' (10 + 3) \ 4 = 3 bytes. iSeqLen 0 gives an upper bound of -1, which is an empty array.
        ReDim OutByte(((iSeqLen + 3) \ 4) - 1)
        ' The copy that NucByte holds here is filled up to whole groups; the caller's array is not
        ' changed.
        If iSeqLen Mod 4 <> 0 Then
            ' The local array is resized to exactly OutByte.Length * 4 entries. For iSeqLen 10
            ' that is 12 entries, indexes 0 to 11, and 11 is the last index the packing loop reads
            ' (group start 8 plus 3). A longer input is cut to that size in the local copy only. A
            ' shorter input grows, and any new entries below iSeqLen stay 0. A 0 matches none of
            ' the four accepted values, so packing then returns False at that group instead of
            ' reading past the end.
            ReDim Preserve NucByte((OutByte.Length * 4) - 1)
            ' Only the tail from iSeqLen up to the new upper bound is overwritten, so the real
            ' bases at 0 to iSeqLen - 1 are untouched. iSeqLen 10 fills indexes 10 and 11, and
            ' iSeqLen 9 fills 9, 10 and 11. At most three entries are written, because a remainder
            ' of 1, 2 or 3 leaves 3, 2 or 1 free slots in the last group.
            For iPosOri = iSeqLen To UBound(NucByte)
                ' d65 has digit value 0, so padding adds nothing to the packed code and the real
                ' bases keep their place weights of 64, 16, 4 and 1. UnpackNuc later gives the
                ' padding back as d65 entries and removes them only through its final resize to
                ' iTrueLen.
                NucByte(iPosOri) = d65
            Next iPosOri
        End If

        ' iPosPacked advances once per group, so at the top of each pass it equals iPosOri \ 4.
        iPosPacked = 0
        ' With iSeqLen 10 the loop visits 0, 4 and 8, the last group being bases 8 and 9 and two
        ' d65. With iSeqLen 0 the body never runs, and the function returns True with an empty
        ' OutByte.
        For iPosOri = 0 To iSeqLen - 1 Step 4
            ' The four nested Select blocks write out the base-4 expansion. This level picks the
            ' 64-code block, the second level the 16-code block within it, the third the 4-code
            ' block, and the fourth the exact code. Every level ends in Case Else, so a byte
            ' outside the four accepted values stops packing at the first group where it appears,
            ' whichever position in the group it holds.
            Select Case NucByte(iPosOri)
                ' First digit 0, so every code in this branch lies in 0 to 63.
                Case d65
                    ' The second base's digit adds 0, 16, 32 or 48.
                    Select Case NucByte(iPosOri + 1)
                        ' Second digit 0 under first digit 0 gives codes 0 to 15.
                        Case d65
                            ' The third base's digit adds 0, 4, 8 or 12.
                            Select Case NucByte(iPosOri + 2)
                                ' Once the first and second bases are both d65, only the last two
                                ' digits are left. Each branch at this level therefore covers four
                                ' codes in a row: d65 here selects codes 0 to 3, and the three
                                ' sibling branches select 4 to 7, 8 to 11 and 12 to 15.
                                Case d65
                                    ' The fourth base's digit is added as is, 0 to 3.
                                    Select Case NucByte(iPosOri + 3)
                                        ' Matching is exact byte equality against the four
                                        ' constants. Any other byte, such as a lower-case letter
                                        ' or a space, reaches Case Else instead of any of these
                                        ' branches, at whatever position it appears.
                                        Case d65
                                            ' All four digits zero give code 0. OutByte starts
                                            ' zero-filled, so a 0 byte does not by itself show
                                            ' that a group was packed; only the return value does.
                                            OutByte(iPosPacked) = 0
                                        ' The fourth position has weight 1, so its digit is added
                                        ' unchanged. d67 here adds 1 to the 0 that the first three
                                        ' d65 values give.
                                        Case d67
                                            ' iPosPacked equals the group number, so the group
                                            ' that starts at NucByte index 4 writes OutByte(1).
                                            ' d65, d65, d65, d67 packs to 1 wherever the group
                                            ' sits in the sequence.
                                            OutByte(iPosPacked) = 1
                                        Case d71
                                            ' d65, d65, d65, d71 is 0*64 + 0*16 + 0*4 + 2 = 2.
                                            OutByte(iPosPacked) = 2
                                        Case d84
                                            ' d65, d65, d65, d84 is 0 + 0 + 0 + 3 = 3. This is the
                                            ' highest code whose first three bases all have digit
                                            ' 0.
                                            OutByte(iPosPacked) = 3
                                        ' A rejected byte ends packing before OutByte(iPosPacked)
                                        ' is written, because writes happen only at this innermost
                                        ' level. Bytes before iPosPacked keep their codes and the
                                        ' rest of OutByte stays 0. A 0 byte unpacks as four d65
                                        ' values if the False result is ignored.
                                        Case Else
                                            ' Return leaves the function from inside the For loop,
                                            ' so both the increment of iPosPacked and the final
                                            ' Return True are skipped. Every Return False in the
                                            ' nested blocks below behaves the same way.
                                            Return False
                                    End Select
                                ' Third digit 1 here gives codes 4 to 7.
                                Case d67
                                    ' After d65, d65, d67 the running value is 0 + 0 + 4 = 4, and
                                    ' the fourth base adds the last 0 to 3. This block can
                                    ' therefore only write codes 4 to 7.
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d65, d67, d65 is 0*64 + 0*16 + 1*4 + 0 = 4.
                                            ' Every code that is a multiple of 4 has d65 as its
                                            ' fourth base, as does a last group whose one free
                                            ' slot was padded.
                                            OutByte(iPosPacked) = 4
                                        Case d67
                                            ' d65, d65, d67, d67 is 4 + 1 = 5.
                                            OutByte(iPosPacked) = 5
                                        Case d71
                                            ' d65, d65, d67, d71 is 4 + 2 = 6. UnpackNuc maps 6
                                            ' back to the same four values, so the round trip
                                            ' holds.
                                            OutByte(iPosPacked) = 6
                                        Case d84
                                            OutByte(iPosPacked) = 7
                                        Case Else
                                            ' This exit is reached when the first three bases of
                                            ' the group match and only the fourth is rejected. All
                                            ' four positions must match before this group's byte
                                            ' is written.
                                            Return False
                                    End Select
                                ' Third digit 2 gives codes 8 to 11.
                                Case d71
                                    ' The third digit 2 adds 2*4 = 8, so this block writes codes 8
                                    ' to 11, depending on the fourth base.
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d65, d71, d65 is 0 + 0 + 8 + 0 = 8.
                                            OutByte(iPosPacked) = 8
                                        Case d67
                                            ' d65, d65, d71, d67 is 8 + 1 = 9.
                                            OutByte(iPosPacked) = 9
                                        Case d71
                                            ' d65, d65, d71, d71 is 8 + 2 = 10.
                                            OutByte(iPosPacked) = 10
                                        Case d84
                                            ' d65, d65, d71, d84 is 0 + 0 + 8 + 3 = 11, the top of
                                            ' the 8 to 11 run.
                                            OutByte(iPosPacked) = 11
                                        Case Else
                                            Return False
                                    End Select
                                ' Third digit 3 gives codes 12 to 15.
                                Case d84
                                    ' The third digit 3 adds 3*4 = 12, the largest value the third
                                    ' digit can give. Codes 12 to 15 here close the whole 0 to 15
                                    ' block that starts with two d65 values.
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d65, d84, d65 is 0 + 0 + 12 + 0 = 12.
                                            OutByte(iPosPacked) = 12
                                        Case d67
                                            ' d65, d65, d84, d67 is 0 + 0 + 12 + 1 = 13.
                                            OutByte(iPosPacked) = 13
                                        Case d71
                                            ' d65, d65, d84, d71 is 12 + 2 = 14.
                                            OutByte(iPosPacked) = 14
                                        Case d84
                                            ' d65, d65, d84, d84 is 12 + 3 = 15. The next code,
                                            ' 16, needs the second digit to step to 1, which is
                                            ' the d67 branch of the second-level Select below.
                                            OutByte(iPosPacked) = 15
                                        Case Else
                                            Return False
                                    End Select
                                ' The third byte is checked only after the first two passed. A bad
                                ' byte in any position therefore still returns False with the
                                ' current group unwritten.
                                Case Else
                                    ' Here the first two positions already matched d65, so this
                                    ' exit catches a rejected third base. The fourth position is
                                    ' never read, so the group fails even if NucByte(iPosOri + 3)
                                    ' holds an accepted base.
                                    Return False
                            End Select
                        ' Second digit 1 under first digit 0 gives 16 plus 0 to 15, so codes 16 to
                        ' 31.
                        Case d67
                            ' The second digit 1 adds 1*16 = 16. The third base then picks a run
                            ' of four within 16 to 31: d65 gives 16 to 19, d67 gives 20 to 23, d71
                            ' gives 24 to 27 and d84 gives 28 to 31.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    ' The prefix d65, d67, d65 fixes the value at 0 + 16 + 0 = 16,
                                    ' and the fourth digit adds 0 to 3.
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d67, d65, d65 is 0*64 + 1*16 + 0*4 + 0 = 16,
                                            ' the lowest code with second digit 1.
                                            OutByte(iPosPacked) = 16
                                        Case d67
                                            ' d65, d67, d65, d67 is 16 + 0 + 1 = 17.
                                            OutByte(iPosPacked) = 17
                                        Case d71
                                            OutByte(iPosPacked) = 18
                                        Case d84
                                            ' d65, d67, d65, d84 is 16 + 0 + 3 = 19.
                                            OutByte(iPosPacked) = 19
                                        Case Else
                                            Return False
                                    End Select
                                ' The third digit 1 adds 4 on top of 16, so this branch covers 20
                                ' to 23.
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d67, d67, d65 is 0 + 16 + 4 + 0 = 20.
                                            OutByte(iPosPacked) = 20
                                        Case d67
                                            ' d65, d67, d67, d67 is 16 + 4 + 1 = 21.
                                            OutByte(iPosPacked) = 21
                                        Case d71
                                            OutByte(iPosPacked) = 22
                                        Case d84
                                            OutByte(iPosPacked) = 23
                                        Case Else
                                            Return False
                                    End Select
                                ' The third digit 2 adds 8 on top of 16, so this branch covers 24
                                ' to 27.
                                Case d71
                                    ' This block has the same layout as every innermost Select:
                                    ' d65, d67, d71 and d84 add 0, 1, 2 and 3 in that order. Here
                                    ' that gives 24, 25, 26 and 27.
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d67, d71, d65 is 0 + 16 + 8 + 0 = 24.
                                            OutByte(iPosPacked) = 24
                                        Case d67
                                            OutByte(iPosPacked) = 25
                                        Case d71
                                            OutByte(iPosPacked) = 26
                                        Case d84
                                            OutByte(iPosPacked) = 27
                                        Case Else
                                            Return False
                                    End Select
                                ' The third digit 3 adds 12 on top of 16, so this branch covers 28
                                ' to 31.
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d67, d84, d65 is 0 + 16 + 12 + 0 = 28.
                                            OutByte(iPosPacked) = 28
                                        Case d67
                                            OutByte(iPosPacked) = 29
                                        Case d71
                                            OutByte(iPosPacked) = 30
                                        Case d84
                                            ' d65, d67, d84, d84 is 16 + 12 + 3 = 31. This is the
                                            ' last code with d67 in second place under a leading
                                            ' d65.
                                            OutByte(iPosPacked) = 31
                                        Case Else
                                            Return False
                                    End Select
                                ' This exit catches a rejected third base after d65, d67. The
                                ' fourth position is not read.
                                Case Else
                                    Return False
                            End Select
                        ' Second digit 2 under first digit 0 gives codes 32 to 47.
                        Case d71
                            ' The second digit 2 adds 2*16 = 32. The third base then picks 32 to
                            ' 35, 36 to 39, 40 to 43 or 44 to 47.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d71, d65, d65 is 0 + 32 + 0 + 0 = 32.
                                            OutByte(iPosPacked) = 32
                                        Case d67
                                            OutByte(iPosPacked) = 33
                                        Case d71
                                            OutByte(iPosPacked) = 34
                                        Case d84
                                            OutByte(iPosPacked) = 35
                                        Case Else
                                            Return False
                                    End Select
                                ' The third digit 1 adds 4 to 32, so this branch covers 36 to 39.
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d71, d67, d65 is 32 + 4 + 0 = 36.
                                            OutByte(iPosPacked) = 36
                                        Case d67
                                            OutByte(iPosPacked) = 37
                                        Case d71
                                            OutByte(iPosPacked) = 38
                                        Case d84
                                            ' d65, d71, d67, d84 is 0 + 32 + 4 + 3 = 39.
                                            OutByte(iPosPacked) = 39
                                        Case Else
                                            Return False
                                    End Select
                                ' The third digit 2 adds 8 to 32, so this branch covers 40 to 43.
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d71, d71, d65 is 32 + 8 + 0 = 40.
                                            OutByte(iPosPacked) = 40
                                        Case d67
                                            OutByte(iPosPacked) = 41
                                        Case d71
                                            OutByte(iPosPacked) = 42
                                        Case d84
                                            ' d65, d71, d71, d84 is 32 + 8 + 3 = 43.
                                            OutByte(iPosPacked) = 43
                                        Case Else
                                            Return False
                                    End Select
                                ' The third digit 3 adds 12 to 32, so this branch covers 44 to 47.
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d71, d84, d65 is 32 + 12 + 0 = 44.
                                            OutByte(iPosPacked) = 44
                                        Case d67
                                            OutByte(iPosPacked) = 45
                                        Case d71
                                            OutByte(iPosPacked) = 46
                                        Case d84
                                            ' d65, d71, d84, d84 is 32 + 12 + 3 = 47, the top of
                                            ' the block that starts d65, d71.
                                            OutByte(iPosPacked) = 47
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    ' This exit catches a rejected third base after d65, d71.
                                    Return False
                            End Select
                        ' Second digit 3 under first digit 0 gives codes 48 to 63.
                        Case d84
                            ' The second digit 3 adds 3*16 = 48, the largest value the second
                            ' digit can give. This block ends the 0 to 63 range of a leading d65.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d84, d65, d65 is 0 + 48 + 0 + 0 = 48.
                                            OutByte(iPosPacked) = 48
                                        Case d67
                                            OutByte(iPosPacked) = 49
                                        Case d71
                                            OutByte(iPosPacked) = 50
                                        Case d84
                                            ' d65, d84, d65, d84 is 48 + 0 + 3 = 51.
                                            OutByte(iPosPacked) = 51
                                        Case Else
                                            Return False
                                    End Select
                                ' The third digit 1 adds 4 to 48, so this branch covers 52 to 55.
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d84, d67, d65 is 48 + 4 + 0 = 52.
                                            OutByte(iPosPacked) = 52
                                        Case d67
                                            OutByte(iPosPacked) = 53
                                        Case d71
                                            OutByte(iPosPacked) = 54
                                        Case d84
                                            ' d65, d84, d67, d84 is 48 + 4 + 3 = 55.
                                            OutByte(iPosPacked) = 55
                                        Case Else
                                            Return False
                                    End Select
                                ' The third digit 2 adds 8 to 48, so this branch covers 56 to 59.
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d84, d71, d65 is 48 + 8 + 0 = 56.
                                            OutByte(iPosPacked) = 56
                                        Case d67
                                            OutByte(iPosPacked) = 57
                                        Case d71
                                            OutByte(iPosPacked) = 58
                                        Case d84
                                            OutByte(iPosPacked) = 59
                                        Case Else
                                            Return False
                                    End Select
                                ' The third digit 3 adds 12 to 48, so this branch covers 60 to 63.
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d65, d84, d84, d65 is 48 + 12 + 0 = 60.
                                            OutByte(iPosPacked) = 60
                                        Case d67
                                            OutByte(iPosPacked) = 61
                                        Case d71
                                            OutByte(iPosPacked) = 62
                                        Case d84
                                            ' d65, d84, d84, d84 is 0 + 48 + 12 + 3 = 63, the
                                            ' largest code with first digit 0. The next code, 64,
                                            ' starts the d67 top-level branch.
                                            OutByte(iPosPacked) = 63
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    ' This exit catches a rejected third base after d65, d84.
                                    Return False
                            End Select
                        ' A bad second byte is rejected before the third and fourth positions are
                        ' read.
                        Case Else
                            ' This is the last exit of the leading-d65 branch. A group that starts
                            ' with d65 either writes a code from 0 to 63 or returns False at one
                            ' of these Case Else lines.
                            Return False
                    End Select
                ' First digit 1 gives codes 64 to 127, each 64 plus the value of the lower three
                ' digits. Example: d67, d65, d71, d84 is 64 + 0 + 8 + 3 = 75.
                Case d67
                    ' This second level repeats the four-way split used under d65. Each branch
                    ' adds 0, 16, 32 or 48 to the base value of 64.
                    Select Case NucByte(iPosOri + 1)
                        Case d65
                            ' After d67, d65 the running value is 64 + 0 = 64. The third base
                            ' selects 64 to 67, 68 to 71, 72 to 75 or 76 to 79.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    ' d67, d65, d65 fixes the value at 64 + 0 + 0 = 64, and the
                                    ' fourth digit adds 0 to 3.
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d65, d65, d65 is 1*64 + 0 + 0 + 0 = 64, the
                                            ' lowest code with first digit 1.
                                            OutByte(iPosPacked) = 64
                                        Case d67
                                            ' d67, d65, d65, d67 is 64 + 0 + 0 + 1 = 65.
                                            OutByte(iPosPacked) = 65
                                        Case d71
                                            OutByte(iPosPacked) = 66
                                        Case d84
                                            OutByte(iPosPacked) = 67
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d65, d67, d65 is 64 + 0 + 4 + 0 = 68.
                                            OutByte(iPosPacked) = 68
                                        Case d67
                                            OutByte(iPosPacked) = 69
                                        Case d71
                                            OutByte(iPosPacked) = 70
                                        Case d84
                                            OutByte(iPosPacked) = 71
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d65, d71, d65 is 64 + 0 + 8 + 0 = 72.
                                            OutByte(iPosPacked) = 72
                                        Case d67
                                            OutByte(iPosPacked) = 73
                                        Case d71
                                            OutByte(iPosPacked) = 74
                                        Case d84
                                            OutByte(iPosPacked) = 75
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d65, d84, d65 is 64 + 0 + 12 + 0 = 76.
                                            OutByte(iPosPacked) = 76
                                        Case d67
                                            OutByte(iPosPacked) = 77
                                        Case d71
                                            OutByte(iPosPacked) = 78
                                        Case d84
                                            OutByte(iPosPacked) = 79
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        ' Second digit 1 under first digit 1 gives codes 80 to 95.
                        Case d67
                            ' After d67, d67 the running value is 64 + 16 = 80, so this block
                            ' covers 80 to 95.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d67, d65, d65 is 64 + 16 + 0 + 0 = 80.
                                            OutByte(iPosPacked) = 80
                                        Case d67
                                            OutByte(iPosPacked) = 81
                                        Case d71
                                            OutByte(iPosPacked) = 82
                                        Case d84
                                            OutByte(iPosPacked) = 83
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            OutByte(iPosPacked) = 84
                                        Case d67
                                            ' d67, d67, d67, d67 is 64 + 16 + 4 + 1 = 85. A group
                                            ' of one base repeated four times gives 0, 85, 170 or
                                            ' 255, because its digit is the same in every place.
                                            OutByte(iPosPacked) = 85
                                        Case d71
                                            OutByte(iPosPacked) = 86
                                        Case d84
                                            OutByte(iPosPacked) = 87
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d67, d71, d65 is 64 + 16 + 8 + 0 = 88.
                                            OutByte(iPosPacked) = 88
                                        Case d67
                                            OutByte(iPosPacked) = 89
                                        Case d71
                                            OutByte(iPosPacked) = 90
                                        Case d84
                                            OutByte(iPosPacked) = 91
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d67, d84, d65 is 64 + 16 + 12 + 0 = 92.
                                            OutByte(iPosPacked) = 92
                                        Case d67
                                            OutByte(iPosPacked) = 93
                                        Case d71
                                            OutByte(iPosPacked) = 94
                                        Case d84
                                            OutByte(iPosPacked) = 95
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        ' Second digit 2 under first digit 1 gives codes 96 to 111.
                        Case d71
                            ' After d67, d71 the running value is 64 + 32 = 96, so this block
                            ' covers 96 to 111.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d71, d65, d65 is 64 + 32 = 96. A last group
                                            ' holding only d67 and d71 also packs to 96, once
                                            ' PackNuc has padded it with two d65 values.
                                            OutByte(iPosPacked) = 96
                                        Case d67
                                            OutByte(iPosPacked) = 97
                                        Case d71
                                            OutByte(iPosPacked) = 98
                                        Case d84
                                            OutByte(iPosPacked) = 99
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d71, d67, d65 is 64 + 32 + 4 + 0 = 100.
                                            OutByte(iPosPacked) = 100
                                        Case d67
                                            OutByte(iPosPacked) = 101
                                        Case d71
                                            OutByte(iPosPacked) = 102
                                        Case d84
                                            OutByte(iPosPacked) = 103
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d71, d71, d65 is 64 + 32 + 8 + 0 = 104.
                                            OutByte(iPosPacked) = 104
                                        Case d67
                                            OutByte(iPosPacked) = 105
                                        Case d71
                                            OutByte(iPosPacked) = 106
                                        Case d84
                                            OutByte(iPosPacked) = 107
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            OutByte(iPosPacked) = 108
                                        Case d67
                                            OutByte(iPosPacked) = 109
                                        Case d71
                                            OutByte(iPosPacked) = 110
                                        Case d84
                                            OutByte(iPosPacked) = 111
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        ' Second digit 3 under first digit 1 gives codes 112 to 127. Here d67
                        ' followed by three d84 values ends at 127.
                        Case d84
                            ' After d67, d84 the running value is 64 + 48 = 112, so this block
                            ' covers 112 to 127.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d84, d65, d65 is 64 + 48 = 112.
                                            OutByte(iPosPacked) = 112
                                        Case d67
                                            OutByte(iPosPacked) = 113
                                        Case d71
                                            OutByte(iPosPacked) = 114
                                        Case d84
                                            OutByte(iPosPacked) = 115
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d84, d67, d65 is 64 + 48 + 4 + 0 = 116.
                                            OutByte(iPosPacked) = 116
                                        Case d67
                                            OutByte(iPosPacked) = 117
                                        Case d71
                                            OutByte(iPosPacked) = 118
                                        Case d84
                                            OutByte(iPosPacked) = 119
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d84, d71, d65 is 64 + 48 + 8 + 0 = 120.
                                            OutByte(iPosPacked) = 120
                                        Case d67
                                            OutByte(iPosPacked) = 121
                                        Case d71
                                            OutByte(iPosPacked) = 122
                                        Case d84
                                            OutByte(iPosPacked) = 123
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d67, d84, d84, d65 is 64 + 48 + 12 + 0 = 124.
                                            OutByte(iPosPacked) = 124
                                        Case d67
                                            OutByte(iPosPacked) = 125
                                        Case d71
                                            OutByte(iPosPacked) = 126
                                        Case d84
                                            ' d67, d84, d84, d84 is 64 + 48 + 12 + 3 = 127, the
                                            ' largest code with first digit 1.
                                            OutByte(iPosPacked) = 127
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        Case Else
                            ' This is the last exit of the leading-d67 branch. A group that starts
                            ' with d67 either writes a code from 64 to 127 or returns False at one
                            ' of these Case Else lines.
                            Return False
                    End Select
                ' First digit 2 gives codes 128 to 191.
                Case d71
                    ' The first digit 2 adds 2*64 = 128, and the second base adds 0, 16, 32 or 48
                    ' on top of that.
                    Select Case NucByte(iPosOri + 1)
                        Case d65
                            ' After d71, d65 the running value is 128, so this block covers 128 to
                            ' 143.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d65, d65, d65 is 2*64 = 128. A last group of
                                            ' just d71 padded with three d65 values gives the same
                                            ' code. Only the true length passed to UnpackNuc
                                            ' separates a lone padded d71 from a real d71, d65,
                                            ' d65, d65.
                                            OutByte(iPosPacked) = 128
                                        Case d67
                                            OutByte(iPosPacked) = 129
                                        Case d71
                                            OutByte(iPosPacked) = 130
                                        Case d84
                                            OutByte(iPosPacked) = 131
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            OutByte(iPosPacked) = 132
                                        Case d67
                                            ' d71, d65, d67, d67 is 128 + 0 + 4 + 1 = 133.
                                            OutByte(iPosPacked) = 133
                                        Case d71
                                            OutByte(iPosPacked) = 134
                                        Case d84
                                            OutByte(iPosPacked) = 135
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d65, d71, d65 is 128 + 0 + 8 + 0 = 136.
                                            OutByte(iPosPacked) = 136
                                        Case d67
                                            OutByte(iPosPacked) = 137
                                        Case d71
                                            OutByte(iPosPacked) = 138
                                        Case d84
                                            OutByte(iPosPacked) = 139
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d65, d84, d65 is 128 + 0 + 12 + 0 = 140.
                                            OutByte(iPosPacked) = 140
                                        Case d67
                                            OutByte(iPosPacked) = 141
                                        Case d71
                                            OutByte(iPosPacked) = 142
                                        Case d84
                                            OutByte(iPosPacked) = 143
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        ' Second digit 1 under first digit 2 gives codes 144 to 159.
                        Case d67
                            ' After d71, d67 the running value is 128 + 16 = 144, so this block
                            ' covers 144 to 159.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d67, d65, d65 is 128 + 16 = 144.
                                            OutByte(iPosPacked) = 144
                                        Case d67
                                            OutByte(iPosPacked) = 145
                                        Case d71
                                            OutByte(iPosPacked) = 146
                                        Case d84
                                            OutByte(iPosPacked) = 147
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            OutByte(iPosPacked) = 148
                                        Case d67
                                            OutByte(iPosPacked) = 149
                                        Case d71
                                            OutByte(iPosPacked) = 150
                                        Case d84
                                            ' d71, d67, d67, d84 is 128 + 16 + 4 + 3 = 151.
                                            OutByte(iPosPacked) = 151
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d67, d71, d65 is 128 + 16 + 8 + 0 = 152.
                                            OutByte(iPosPacked) = 152
                                        Case d67
                                            OutByte(iPosPacked) = 153
                                        Case d71
                                            OutByte(iPosPacked) = 154
                                        Case d84
                                            OutByte(iPosPacked) = 155
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d67, d84, d65 is 128 + 16 + 12 + 0 = 156.
                                            OutByte(iPosPacked) = 156
                                        Case d67
                                            OutByte(iPosPacked) = 157
                                        Case d71
                                            OutByte(iPosPacked) = 158
                                        Case d84
                                            OutByte(iPosPacked) = 159
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        ' Second digit 2 under first digit 2 gives codes 160 to 175.
                        Case d71
                            ' After d71, d71 the running value is 128 + 32 = 160, so this block
                            ' covers 160 to 175.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d71, d65, d65 is 128 + 32 = 160.
                                            OutByte(iPosPacked) = 160
                                        Case d67
                                            OutByte(iPosPacked) = 161
                                        Case d71
                                            OutByte(iPosPacked) = 162
                                        Case d84
                                            OutByte(iPosPacked) = 163
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            OutByte(iPosPacked) = 164
                                        Case d67
                                            ' d71, d71, d67, d67 is 128 + 32 + 4 + 1 = 165.
                                            OutByte(iPosPacked) = 165
                                        Case d71
                                            OutByte(iPosPacked) = 166
                                        Case d84
                                            OutByte(iPosPacked) = 167
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d71, d71, d65 is 128 + 32 + 8 + 0 = 168.
                                            OutByte(iPosPacked) = 168
                                        Case d67
                                            OutByte(iPosPacked) = 169
                                        Case d71
                                            ' d71, d71, d71, d71 is 128 + 32 + 8 + 2 = 170. That
                                            ' is twice the 85 of four d67 values, because every
                                            ' digit doubles.
                                            OutByte(iPosPacked) = 170
                                        Case d84
                                            OutByte(iPosPacked) = 171
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d71, d84, d65 is 128 + 32 + 12 + 0 = 172.
                                            OutByte(iPosPacked) = 172
                                        Case d67
                                            OutByte(iPosPacked) = 173
                                        Case d71
                                            OutByte(iPosPacked) = 174
                                        Case d84
                                            OutByte(iPosPacked) = 175
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        ' Second digit 3 under first digit 2 gives codes 176 to 191.
                        Case d84
                            ' After d71, d84 the running value is 128 + 48 = 176, so this block
                            ' covers 176 to 191.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d84, d65, d65 is 128 + 48 = 176.
                                            OutByte(iPosPacked) = 176
                                        Case d67
                                            OutByte(iPosPacked) = 177
                                        Case d71
                                            OutByte(iPosPacked) = 178
                                        Case d84
                                            OutByte(iPosPacked) = 179
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d84, d67, d65 is 128 + 48 + 4 + 0 = 180.
                                            OutByte(iPosPacked) = 180
                                        Case d67
                                            OutByte(iPosPacked) = 181
                                        Case d71
                                            OutByte(iPosPacked) = 182
                                        Case d84
                                            OutByte(iPosPacked) = 183
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            OutByte(iPosPacked) = 184
                                        Case d67
                                            OutByte(iPosPacked) = 185
                                        Case d71
                                            ' d71, d84, d71, d71 is 128 + 48 + 8 + 2 = 186.
                                            OutByte(iPosPacked) = 186
                                        Case d84
                                            OutByte(iPosPacked) = 187
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d71, d84, d84, d65 is 128 + 48 + 12 + 0 = 188.
                                            OutByte(iPosPacked) = 188
                                        Case d67
                                            OutByte(iPosPacked) = 189
                                        Case d71
                                            OutByte(iPosPacked) = 190
                                        Case d84
                                            OutByte(iPosPacked) = 191
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        Case Else
                            ' This is the last exit of the leading-d71 branch. A group that starts
                            ' with d71 either writes a code from 128 to 191 or returns False at
                            ' one of these Case Else lines.
                            Return False
                    End Select
                ' First digit 3 gives codes 192 to 255. With this branch all 256 byte values are
                ' in use, so no code is left over for a marker or a padding value.
                Case d84
                    ' The first digit 3 adds 3*64 = 192, which leaves 0 to 63 for the other three
                    ' bases. This branch therefore writes 192 to 255, the top of the Byte range.
                    Select Case NucByte(iPosOri + 1)
                        Case d65
                            ' After d84, d65 the running value is 192, so this block covers 192 to
                            ' 207.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d65, d65, d65 is 3*64 = 192.
                                            OutByte(iPosPacked) = 192
                                        Case d67
                                            OutByte(iPosPacked) = 193
                                        Case d71
                                            OutByte(iPosPacked) = 194
                                        Case d84
                                            OutByte(iPosPacked) = 195
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d65, d67, d65 is 192 + 0 + 4 + 0 = 196.
                                            OutByte(iPosPacked) = 196
                                        Case d67
                                            OutByte(iPosPacked) = 197
                                        Case d71
                                            OutByte(iPosPacked) = 198
                                        Case d84
                                            ' d84, d65, d67, d84 is 192 + 0 + 4 + 3 = 199.
                                            OutByte(iPosPacked) = 199
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d65, d71, d65 is 192 + 0 + 8 + 0 = 200.
                                            OutByte(iPosPacked) = 200
                                        Case d67
                                            OutByte(iPosPacked) = 201
                                        Case d71
                                            OutByte(iPosPacked) = 202
                                        Case d84
                                            OutByte(iPosPacked) = 203
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d65, d84, d65 is 192 + 0 + 12 + 0 = 204.
                                            OutByte(iPosPacked) = 204
                                        Case d67
                                            OutByte(iPosPacked) = 205
                                        Case d71
                                            OutByte(iPosPacked) = 206
                                        Case d84
                                            OutByte(iPosPacked) = 207
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        ' Second digit 1 under first digit 3 gives codes 208 to 223.
                        Case d67
                            ' After d84, d67 the running value is 192 + 16 = 208, so this block
                            ' covers 208 to 223.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d67, d65, d65 is 192 + 16 = 208.
                                            OutByte(iPosPacked) = 208
                                        Case d67
                                            OutByte(iPosPacked) = 209
                                        Case d71
                                            OutByte(iPosPacked) = 210
                                        Case d84
                                            OutByte(iPosPacked) = 211
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            OutByte(iPosPacked) = 212
                                        Case d67
                                            ' d84, d67, d67, d67 is 192 + 16 + 4 + 1 = 213.
                                            OutByte(iPosPacked) = 213
                                        Case d71
                                            OutByte(iPosPacked) = 214
                                        Case d84
                                            OutByte(iPosPacked) = 215
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d67, d71, d65 is 192 + 16 + 8 + 0 = 216.
                                            OutByte(iPosPacked) = 216
                                        Case d67
                                            OutByte(iPosPacked) = 217
                                        Case d71
                                            OutByte(iPosPacked) = 218
                                        Case d84
                                            OutByte(iPosPacked) = 219
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d67, d84, d65 is 192 + 16 + 12 + 0 = 220.
                                            OutByte(iPosPacked) = 220
                                        Case d67
                                            OutByte(iPosPacked) = 221
                                        Case d71
                                            OutByte(iPosPacked) = 222
                                        Case d84
                                            OutByte(iPosPacked) = 223
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        ' Second digit 2 under first digit 3 gives codes 224 to 239.
                        Case d71
                            ' After d84, d71 the running value is 192 + 32 = 224, so this block
                            ' covers 224 to 239.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d71, d65, d65 is 192 + 32 = 224.
                                            OutByte(iPosPacked) = 224
                                        Case d67
                                            OutByte(iPosPacked) = 225
                                        Case d71
                                            OutByte(iPosPacked) = 226
                                        Case d84
                                            OutByte(iPosPacked) = 227
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            OutByte(iPosPacked) = 228
                                        Case d67
                                            OutByte(iPosPacked) = 229
                                        Case d71
                                            OutByte(iPosPacked) = 230
                                        Case d84
                                            ' d84, d71, d67, d84 is 192 + 32 + 4 + 3 = 231.
                                            OutByte(iPosPacked) = 231
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d71, d71, d65 is 192 + 32 + 8 + 0 = 232.
                                            OutByte(iPosPacked) = 232
                                        Case d67
                                            OutByte(iPosPacked) = 233
                                        Case d71
                                            OutByte(iPosPacked) = 234
                                        Case d84
                                            OutByte(iPosPacked) = 235
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d71, d84, d65 is 192 + 32 + 12 + 0 = 236.
                                            OutByte(iPosPacked) = 236
                                        Case d67
                                            OutByte(iPosPacked) = 237
                                        Case d71
                                            OutByte(iPosPacked) = 238
                                        Case d84
                                            OutByte(iPosPacked) = 239
                                        Case Else
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        ' Second digit 3 under first digit 3 gives codes 240 to 255.
                        Case d84
                            ' After d84, d84 the running value is 192 + 48 = 240, so this block
                            ' covers the last sixteen codes, 240 to 255.
                            Select Case NucByte(iPosOri + 2)
                                Case d65
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d84, d65, d65 is 192 + 48 = 240.
                                            OutByte(iPosPacked) = 240
                                        Case d67
                                            OutByte(iPosPacked) = 241
                                        Case d71
                                            OutByte(iPosPacked) = 242
                                        Case d84
                                            OutByte(iPosPacked) = 243
                                        Case Else
                                            Return False
                                    End Select
                                Case d67
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d84, d67, d65 is 240 + 4 + 0 = 244.
                                            OutByte(iPosPacked) = 244
                                        Case d67
                                            OutByte(iPosPacked) = 245
                                        Case d71
                                            OutByte(iPosPacked) = 246
                                        Case d84
                                            OutByte(iPosPacked) = 247
                                        Case Else
                                            Return False
                                    End Select
                                Case d71
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            OutByte(iPosPacked) = 248
                                        ' Under d84, d84, d71 the value is 240 + 8 = 248, so d67
                                        ' in the fourth position gives 249.
                                        Case d67
                                            OutByte(iPosPacked) = 249
                                        Case d71
                                            OutByte(iPosPacked) = 250
                                        Case d84
                                            OutByte(iPosPacked) = 251
                                        Case Else
                                            Return False
                                    End Select
                                Case d84
                                    Select Case NucByte(iPosOri + 3)
                                        Case d65
                                            ' d84, d84, d84, d65 is 240 + 12 + 0 = 252.
                                            OutByte(iPosPacked) = 252
                                        Case d67
                                            OutByte(iPosPacked) = 253
                                        Case d71
                                            ' d84, d84, d84, d71 is 192 + 48 + 12 + 2 = 254.
                                            OutByte(iPosPacked) = 254
                                        ' d84 in all four positions is the largest code: 3*64 +
                                        ' 3*16 + 3*4 + 3 = 255.
                                        Case d84
                                            OutByte(iPosPacked) = 255
                                        Case Else
                                            ' A group of d84, d84, d84 followed by a rejected byte
                                            ' ends here. This is the deepest possible failure,
                                            ' since the three earlier positions all had to match
                                            ' first.
                                            Return False
                                    End Select
                                Case Else
                                    Return False
                            End Select
                        Case Else
                            ' This exit catches a rejected second base after a leading d84.
                            ' Together with the other three second-level Case Else lines, it
                            ' handles every group that fails at its second position.
                            Return False
                    End Select
                ' A bad first byte is rejected before the other three positions of the group are
                ' read.
                Case Else
                    ' As the outermost Case Else, this is reached only when the first byte of the
                    ' group matches none of d65, d67, d71 and d84. Every accepted first byte
                    ' enters one of the four branches above.
                    Return False
            End Select
            ' One output byte per group. A failing group returns before this line, so iPosPacked
            ' never runs past the last written index.
            iPosPacked = iPosPacked + 1
        Next iPosOri

        ' Reached only when every base was valid.
        Return True
    End Function

    ''' <summary>
    ''' Expands PackedByte(0) through PackedByte(iPackedLen - 1) into four base values each, then
    ''' sizes OriginalByte to exactly iTrueLen entries. This is the inverse of the mapping in
    ''' PackNuc. A code splits into the digits code \ 64, (code \ 16) Mod 4, (code \ 4) Mod 4 and
    ''' code Mod 4. These map back as 0 = d65, 1 = d67, 2 = d71 and 3 = d84. Example: 108 splits
    ''' into 1, 2, 3, 0, which is d67, d71, d84, d65. Every byte value from 0 to 255 has a case, so
    ''' no packed byte is rejected.
    ''' </summary>
    Public Sub UnpackNuc(ByVal PackedByte() As Byte, ByVal iPackedLen As Integer, ByVal iTrueLen As Integer, ByRef OriginalByte() As Byte)
        ' iPacked walks PackedByte from 0 to iPackedLen - 1, and each step fills one group of four
        ' output entries. When iPackedLen is 0 or less the loop body never runs.
        Dim iPacked As Integer
        ' iOri is the first output index of the current group. It is always a multiple of 4 and at
        ' most iPackedLen * 4 - 4, so iOri + 3 is still inside the array sized below.
        Dim iOri As Integer

        ' Sized for every packed byte before trimming: iPackedLen 3 gives 12 entries, indexes 0 to
        ' 11. iPackedLen 0 gives an empty array. The caller's previous OriginalByte is discarded.
        ReDim OriginalByte(iPackedLen * 4 - 1)

        ' PackedByte needs at least iPackedLen entries; its own length is not consulted.
        For iPacked = 0 To iPackedLen - 1
            ' Group k of the output starts at 4 * k. For example, packed index 2 fills entries 8
            ' to 11.
            iOri = iPacked * 4
            ' Cases run in code order. Each run of four codes shares its first three bases and
            ' cycles the last through d65, d67, d71, d84, matching the innermost Select in
            ' PackNuc.
            Select Case PackedByte(iPacked)
                ' Code 0 has all digits zero and gives four d65 values. PackNuc never makes a
                ' whole group out of padding, because padding fills at most three of the four
                ' places, so a 0 always holds at least one real d65.
                Case 0
                    ' Each of the 256 cases writes all four entries iOri to iOri + 3. After the
                    ' loop, every entry up to iPackedLen * 4 - 1 holds one of the four base
                    ' values, and none keeps the 0 left by the ReDim.
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    ' The fourth entry takes the lowest digit, code Mod 4, which is 0 for code 0.
                    OriginalByte(iOri + 3) = d65
                ' 1 Mod 4 is 1 and the higher digits are 0, so only the fourth entry changes, to
                ' d67.
                Case 1
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    ' The lowest digit 1 maps to d67. Among codes 0 to 3, only this last entry
                    ' changes from case to case.
                    OriginalByte(iOri + 3) = d67
                Case 2
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 3
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                ' 4 splits into 0, 0, 1, 0, so the third entry becomes d67 and the fourth goes
                ' back to d65.
                Case 4
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 5
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                ' 6 splits into 0, 0, 1, 2: (6 \ 4) Mod 4 is 1 and 6 Mod 4 is 2. That gives d65,
                ' d65, d67, d71, which PackNuc packs as 4 + 2.
                Case 6
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 7
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                ' 8 splits into 0, 0, 2, 0, which puts d71 in the third entry.
                Case 8
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 9
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                ' 10 splits into 0, 0, 2, 2, so both of the last two entries are d71.
                Case 10
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                Case 11
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                ' 12 splits into 0, 0, 3, 0, which puts d84 in the third entry.
                Case 12
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 13
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 14
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                ' 15 splits into 0, 0, 3, 3. It is the largest code whose first two entries are
                ' both d65.
                Case 15
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' From code 16 the second base is d67. The second base moves to the next value
                ' every 16 codes and wraps every 64.
                Case 16
                    ' 16 splits into 0, 1, 0, 0. The first entry is still d65, and only the second
                    ' has moved on.
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 17
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 18
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 19
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                ' 20 splits into 0, 1, 1, 0: 20 \ 16 is 1, (20 \ 4) Mod 4 is 1 and 20 Mod 4 is 0.
                Case 20
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 21
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                Case 22
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 23
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                ' 24 splits into 0, 1, 2, 0, since (24 \ 4) Mod 4 is 6 Mod 4 = 2.
                Case 24
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 25
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 26
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                ' 27 splits into 0, 1, 2, 3: 27 \ 16 is 1, (27 \ 4) Mod 4 is 6 Mod 4 = 2 and 27
                ' Mod 4 is 3. That gives d65, d67, d71, d84.
                Case 27
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 28
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 29
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 30
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                ' 31 splits into 0, 1, 3, 3. It ends the run of codes that have d67 second.
                Case 31
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' Codes 32 to 47 have d65 then d71 as their first two bases.
                Case 32
                    ' 32 splits into 0, 2, 0, 0, since 32 \ 16 is 2.
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 33
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 34
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 35
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 36
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 37
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                Case 38
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 39
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                ' 40 splits into 0, 2, 2, 0: 40 \ 16 is 2, and (40 \ 4) Mod 4 is 10 Mod 4 = 2.
                Case 40
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 41
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 42
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                ' 43 splits into 0, 2, 2, 3: (43 \ 4) Mod 4 is 10 Mod 4 = 2 and 43 Mod 4 is 3.
                Case 43
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 44
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 45
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 46
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                Case 47
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' Codes 48 to 63 have d65 then d84 as their first two bases.
                Case 48
                    ' 48 splits into 0, 3, 0, 0, since 48 \ 16 is 3.
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 49
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 50
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 51
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 52
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 53
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                ' 54 splits into 0, 3, 1, 2: 54 \ 16 is 3, (54 \ 4) Mod 4 is 13 Mod 4 = 1 and 54
                ' Mod 4 is 2. That gives d65, d84, d67, d71.
                Case 54
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 55
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 56
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 57
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 58
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                Case 59
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                ' 60 splits into 0, 3, 3, 0: 60 \ 16 is 3 and (60 \ 4) Mod 4 is 15 Mod 4 = 3.
                Case 60
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 61
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 62
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                Case 63
                    OriginalByte(iOri) = d65
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' Codes 64 to 127 start with d67, matching the second top-level branch of PackNuc.
                Case 64
                    ' 64 \ 64 is 1, so from this case on the first entry is d67 and the lower
                    ' three digits start again at 0, 0, 0.
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 65
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 66
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 67
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 68
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 69
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                ' 70 splits into 1, 0, 1, 2: 70 \ 64 is 1, (70 \ 16) Mod 4 is 4 Mod 4 = 0, (70 \
                ' 4) Mod 4 is 17 Mod 4 = 1 and 70 Mod 4 is 2.
                Case 70
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 71
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 72
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 73
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 74
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                Case 75
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 76
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 77
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 78
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                ' 79 splits into 1, 0, 3, 3: (79 \ 16) Mod 4 is 4 Mod 4 = 0 and (79 \ 4) Mod 4 is
                ' 19 Mod 4 = 3. That gives d67, d65, d84, d84.
                Case 79
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' Codes 80 to 95 have d67 in both of the first two positions.
                Case 80
                    ' 80 splits into 1, 1, 0, 0, since (80 \ 16) Mod 4 is 5 Mod 4 = 1.
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 81
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 82
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 83
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 84
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                ' 85 splits into 1, 1, 1, 1, so all four entries are d67.
                Case 85
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                Case 86
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 87
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 88
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 89
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 90
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                ' 91 splits into 1, 1, 2, 3: (91 \ 16) Mod 4 is 5 Mod 4 = 1, (91 \ 4) Mod 4 is 22
                ' Mod 4 = 2 and 91 Mod 4 is 3.
                Case 91
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 92
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 93
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 94
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                Case 95
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' 96 splits into 1, 2, 0, 0. If one packed byte 96 is passed with iTrueLen 2, the
                ' loop writes d67, d71, d65, d65, and the final resize keeps only d67 and d71.
                Case 96
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 97
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 98
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 99
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 100
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 101
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                Case 102
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                ' 103 splits into 1, 2, 1, 3: (103 \ 16) Mod 4 is 6 Mod 4 = 2 and (103 \ 4) Mod 4
                ' is 25 Mod 4 = 1.
                Case 103
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 104
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 105
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 106
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                Case 107
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 108
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 109
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 110
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                Case 111
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' 112 splits into 1, 3, 0, 0, since (112 \ 16) Mod 4 is 7 Mod 4 = 3.
                Case 112
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 113
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 114
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 115
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 116
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 117
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                Case 118
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 119
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 120
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 121
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                ' 122 splits into 1, 3, 2, 2: (122 \ 16) Mod 4 is 7 Mod 4 = 3 and (122 \ 4) Mod 4
                ' is 30 Mod 4 = 2. That gives d67, d84, d71, d71.
                Case 122
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                Case 123
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 124
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 125
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 126
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                ' 127 splits into 1, 3, 3, 3. It is the last code whose first entry is d67.
                Case 127
                    OriginalByte(iOri) = d67
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' Codes 128 to 191 start with d71.
                Case 128
                    ' 128 \ 64 is 2, so the first entry becomes d71 and the lower digits start
                    ' again at zero.
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 129
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 130
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 131
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 132
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 133
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                Case 134
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 135
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 136
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 137
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 138
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                ' 139 splits into 2, 0, 2, 3: (139 \ 16) Mod 4 is 8 Mod 4 = 0 and (139 \ 4) Mod 4
                ' is 34 Mod 4 = 2.
                Case 139
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 140
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 141
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 142
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                Case 143
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' 144 splits into 2, 1, 0, 0, since (144 \ 16) Mod 4 is 9 Mod 4 = 1.
                Case 144
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 145
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 146
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 147
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 148
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 149
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                Case 150
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 151
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 152
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 153
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 154
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                ' 155 splits into 2, 1, 2, 3: (155 \ 16) Mod 4 is 9 Mod 4 = 1 and (155 \ 4) Mod 4
                ' is 38 Mod 4 = 2.
                Case 155
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 156
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 157
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 158
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                Case 159
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' Codes 160 to 175 have d71 in both of the first two positions.
                Case 160
                    ' 160 splits into 2, 2, 0, 0, since (160 \ 16) Mod 4 is 10 Mod 4 = 2.
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 161
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 162
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 163
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 164
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 165
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                Case 166
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 167
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 168
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 169
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                ' 170 splits into 2, 2, 2, 2, so all four entries are d71.
                Case 170
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                Case 171
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 172
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 173
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 174
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                Case 175
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' 176 splits into 2, 3, 0, 0, since (176 \ 16) Mod 4 is 11 Mod 4 = 3.
                Case 176
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 177
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 178
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 179
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 180
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 181
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                ' 182 splits into 2, 3, 1, 2: (182 \ 16) Mod 4 is 11 Mod 4 = 3 and (182 \ 4) Mod 4
                ' is 45 Mod 4 = 1. That gives d71, d84, d67, d71.
                Case 182
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 183
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 184
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 185
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 186
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                Case 187
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 188
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 189
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 190
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                Case 191
                    OriginalByte(iOri) = d71
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' Codes 192 to 255 start with d84.
                Case 192
                    ' 192 \ 64 is 3, the largest first digit, so every case from here to the end
                    ' starts with d84.
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 193
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 194
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 195
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 196
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 197
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                ' 198 splits into 3, 0, 1, 2: (198 \ 16) Mod 4 is 12 Mod 4 = 0 and (198 \ 4) Mod 4
                ' is 49 Mod 4 = 1.
                Case 198
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 199
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 200
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 201
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 202
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                Case 203
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 204
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 205
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 206
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                Case 207
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d65
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' 208 splits into 3, 1, 0, 0, since (208 \ 16) Mod 4 is 13 Mod 4 = 1.
                Case 208
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 209
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 210
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 211
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 212
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 213
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                Case 214
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 215
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                ' 216 splits into 3, 1, 2, 0: (216 \ 16) Mod 4 is 13 Mod 4 = 1 and (216 \ 4) Mod 4
                ' is 54 Mod 4 = 2.
                Case 216
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 217
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 218
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                Case 219
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 220
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 221
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 222
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                Case 223
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d67
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' 224 splits into 3, 2, 0, 0, since (224 \ 16) Mod 4 is 14 Mod 4 = 2.
                Case 224
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 225
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 226
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 227
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 228
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 229
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                Case 230
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                ' 231 splits into 3, 2, 1, 3: (231 \ 16) Mod 4 is 14 Mod 4 = 2 and (231 \ 4) Mod 4
                ' is 57 Mod 4 = 1.
                Case 231
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 232
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                Case 233
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 234
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                Case 235
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 236
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 237
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 238
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                Case 239
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d71
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d84
                ' Codes 240 to 255 have d84 in both of the first two positions.
                Case 240
                    ' 240 splits into 3, 3, 0, 0: 240 \ 16 is 15, and 15 Mod 4 is 3.
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d65
                Case 241
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d67
                Case 242
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d71
                Case 243
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d65
                    OriginalByte(iOri + 3) = d84
                Case 244
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d65
                Case 245
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d67
                Case 246
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d71
                Case 247
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d67
                    OriginalByte(iOri + 3) = d84
                Case 248
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d65
                ' 249 splits into 3, 3, 2, 1: (249 \ 16) Mod 4 is 15 Mod 4 = 3 and (249 \ 4) Mod 4
                ' is 62 Mod 4 = 2. That gives d84, d84, d71, d67.
                Case 249
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d67
                Case 250
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d71
                Case 251
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d71
                    OriginalByte(iOri + 3) = d84
                Case 252
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d65
                Case 253
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d67
                Case 254
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    OriginalByte(iOri + 3) = d71
                ' 255 is the largest Byte value and splits into 3, 3, 3, 3, so this is the final
                ' case of the table.
                Case 255
                    OriginalByte(iOri) = d84
                    OriginalByte(iOri + 1) = d84
                    OriginalByte(iOri + 2) = d84
                    ' Writing the fourth entry completes the group. The next pass moves iOri on by
                    ' 4, so groups never overlap and each packed byte owns exactly four entries.
                    OriginalByte(iOri + 3) = d84
                Case Else

            End Select
        Next iPacked

        ' Sets the result to the real base count. Twelve unpacked entries with iTrueLen 10 keep
        ' entries 0 to 9 and drop the last two. PackNuc gives (iTrueLen + 3) \ 4 bytes, so 10
        ' bases come back from 3 bytes. If iTrueLen is larger than iPackedLen * 4, Preserve
        ' keeps every unpacked entry and the added entries are 0. iTrueLen 0 leaves an empty
        ' array.
        ReDim Preserve OriginalByte(iTrueLen - 1)
    End Sub
End Module
