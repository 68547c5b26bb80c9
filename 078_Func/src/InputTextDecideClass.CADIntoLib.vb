' RebarChange.InputTextDecideClass: the key filter of the size and offset boxes that 069 CADIntoLibIxreVik's batch
' dialogs (BacthForm, CableTrayBacthForm, DuctBacthForm, SprayBacthForm, VerticaBacthForm, BatchModifideFrm) and its
' conversion preview (ComPreviewFrm), check list (InspectForm) and cable tray and duct forms (CableTrayChangeForm, DuctChangeForm) call from KeyPress, written from those calls, with the kinds of input they name. A control key (Backspace, Ctrl+C ...) always passes.
Namespace Global.RebarChange
    Partial Public Class InputTextDecideClass
        Public Enum InputType
            ''' <summary>a whole number: digits</summary>
            Number
            ''' <summary>a whole number that may stay empty: digits</summary>
            PositiveIntegerWithNull
            ''' <summary>a number that must be given: digits</summary>
            MustNumber
            ''' <summary>a whole number in a grid cell: digits</summary>
            TextInt
            ''' <summary>a number with a fraction and a sign: digits, "." and "-"</summary>
            [Double]
            ''' <summary>a height or depth, above or below: digits and "-"</summary>
            holeDepth
            ''' <summary>a whole number with a sign: digits and "-"</summary>
            NumberInput
            ''' <summary>a size or thickness in the check list's grid (InspectForm): digits, "." and the "x"/"*" between
            ''' width and height (400x400, 400*400)</summary>
            Size
            ''' <summary>a length or diameter with up to two decimals (069 PipeChangeFrm): digits and "."</summary>
            两位小数
            ''' <summary>a whole number above 0 (069 CableTrayChangeForm's 最大长度, 最大高度): digits</summary>
            NumberIntPlus
            ''' <summary>a list of widths (069 CableTrayChangeForm's 默认宽度, split at ",", "，" and "、"): digits, "." and
            ''' the separators</summary>
            FushChar
            ''' <summary>a whole number above 0 (069 DuctChangeForm's 最大长度, 最大高度): digits</summary>
            PositiveInteger
            ''' <summary>a list of whole numbers (069 DuctChangeForm's 默认宽度): digits and the separators ",", "，" and
            ''' "、"</summary>
            PositiveIntegerSplit
            ''' <summary>a number with a fraction (069 PavementChangeFrm's area limit): digits and "."</summary>
            NumberDecimal
            ''' <summary>a list of words (069 ExpansionJointChangeFrm's keywords of the joint types): letters and the separators
            ''' ",", "，" and "、"</summary>
            ONLYCHAR
            ''' <summary>a name (069 WallSetForm's name prefix): anything but \ : { } [ ] | ; &lt; &gt; ? ` ~</summary>
            NameString
            ''' <summary>a level offset in metres (069 ZJForm's 指定桩基标高): digits, "." and "-"</summary>
            decimals
            ''' <summary>a whole number (069 ZJForm's pile length and perimeter/area bounds): digits</summary>
            [Integer]
            ''' <summary>a name (069 ZJForm's name prefix and pile name): as NameString</summary>
            character
            ''' <summary>a length (069 GirderChangleForm's 最大距离): digits and "."</summary>
            JustDouble
            ''' <summary>a width (069 GirderChangleForm's 最小宽度, 最大宽度): digits and "."</summary>
            Calculation
            ''' <summary>a name (069 GirderChangleForm's 默认名称): as NameString</summary>
            Name
            ''' <summary>a length or width (069 JCLForm): digits and "."</summary>
            FloatInput
            ''' <summary>a name or name prefix (069 JCLForm): as NameString</summary>
            StringInput
            ''' <summary>a size, perimeter or area without a sign (069 PoleForm's limits): digits and "."</summary>
            数字无符号
            ''' <summary>a name or a list of names (069 PoleForm's column name, name prefix and label keys "KZ,LZ"): letters,
            ''' digits, "-" and the separators ",", "，" and "、"</summary>
            横线隔开
            ''' <summary>a size, thickness or perimeter (069 DLJForm): digits</summary>
            OnlyNumAndBs
            ''' <summary>an elevation offset above or below (069 DLJForm): digits and "-"</summary>
            OnlyNumAndMinusAndBs
            ''' <summary>a name or name prefix (069 DLJForm): English letters and digits</summary>
            OnlyInputEnglishAndNumAndBs
        End Enum

        ''' <summary>Drops the typed key (e.Handled) unless it fits the kind of input.</summary>
        Public Shared Sub InputTextlimited(ByVal e As System.Windows.Forms.KeyPressEventArgs, ByVal type As InputType)
            If Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) Then Exit Sub
            Select Case type
                Case InputType.Double, InputType.decimals
                    e.Handled = e.KeyChar <> "."c AndAlso e.KeyChar <> "-"c
                Case InputType.holeDepth, InputType.NumberInput, InputType.OnlyNumAndMinusAndBs
                    e.Handled = e.KeyChar <> "-"c
                Case InputType.两位小数, InputType.NumberDecimal, InputType.JustDouble, InputType.Calculation, InputType.FloatInput, InputType.数字无符号
                    e.Handled = e.KeyChar <> "."c
                Case InputType.FushChar
                    e.Handled = ".,，、 ".IndexOf(e.KeyChar) < 0
                Case InputType.PositiveIntegerSplit
                    e.Handled = ",，、 ".IndexOf(e.KeyChar) < 0
                Case InputType.ONLYCHAR
                    e.Handled = Not Char.IsLetter(e.KeyChar) AndAlso ",，、".IndexOf(e.KeyChar) < 0
                Case InputType.Size
                    e.Handled = "xX*.".IndexOf(e.KeyChar) < 0
                Case InputType.横线隔开
                    e.Handled = Not Char.IsLetter(e.KeyChar) AndAlso "-,，、".IndexOf(e.KeyChar) < 0
                Case InputType.NameString, InputType.character, InputType.Name, InputType.StringInput
                    e.Handled = "\:{}[]|;<>?`~".IndexOf(e.KeyChar) >= 0
                Case InputType.OnlyInputEnglishAndNumAndBs
                    e.Handled = Not ((e.KeyChar >= "a"c AndAlso e.KeyChar <= "z"c) OrElse (e.KeyChar >= "A"c AndAlso e.KeyChar <= "Z"c))
                Case Else
                    e.Handled = True
            End Select
        End Sub
    End Class
End Namespace
