// Stand-in for the Vietnamese input-method library that TextInputForm uses (no registry serves it): own code, with
// only the members TextInputForm calls. While ViEnabled is on, Telex keystrokes typed after a word's letters are
// composed into Vietnamese letters (aa â, aw ă, ee ê, oo ô, ow ơ, uw ư, dd đ; tones s f r x j, z clears); while it is
// off, typing is left alone.
using System.Collections.Generic;
using System.Windows.Forms;

namespace Net.SourceForge.Vietpad.InputMethod
{
    public enum InputMethods
    {
        TELEX
    }

    public class VietKeyHandler
    {
        public static InputMethods InputMethod { get; set; }

        public static bool ViEnabled { get; set; }

        // Each row: a vowel with no tone, then with the tones of the keys s, f, r, x, j.
        private static readonly string[] Vowels = { "aáàảãạ", "ăắằẳẵặ", "âấầẩẫậ", "eéèẻẽẹ", "êếềểễệ", "iíìỉĩị", "oóòỏõọ", "ôốồổỗộ", "ơớờởỡợ", "uúùủũụ", "ưứừửữự", "yýỳỷỹỵ" };
        // The row of each vowel's plain form (ă and â are shapes of a, and so on).
        private static readonly int[] Plain = { 0, 0, 0, 3, 3, 5, 6, 6, 6, 9, 9, 11 };
        private const string ToneKeys = "zsfrxj";

        private readonly TextBoxBase textBox;

        public VietKeyHandler(TextBoxBase textBox)
        {
            this.textBox = textBox;
        }

        public void OnKeyPress(object sender, KeyPressEventArgs e)
        {
            if (!ViEnabled || e.Handled || this.textBox.SelectionLength > 0)
            {
                return;
            }
            string text = this.textBox.Text;
            int end = this.textBox.SelectionStart;
            int start = end;
            while (start > 0 && char.IsLetter(text[start - 1]))
            {
                start--;
            }
            string composed = Compose(text.Substring(start, end - start).ToCharArray(), e.KeyChar);
            if (composed == null)
            {
                return;
            }
            this.textBox.Select(start, end - start);
            this.textBox.SelectedText = composed;
            e.Handled = true;
        }

        /// <summary>
        /// The word as the key changes it, or null when the key is only to be typed.
        /// </summary>
        private static string Compose(char[] word, char keyChar)
        {
            char key = char.ToLowerInvariant(keyChar);
            if (word.Length == 0)
            {
                return null;
            }
            if (key == 'd')
            {
                if (char.ToLowerInvariant(word[0]) == 'd' || char.ToLowerInvariant(word[0]) == 'đ')
                {
                    bool undo = char.ToLowerInvariant(word[0]) == 'đ';
                    word[0] = Case(undo ? 'd' : 'đ', word[0]);
                    return new string(word) + (undo ? keyChar.ToString() : "");
                }
                return null;
            }
            int tone = ToneKeys.IndexOf(key);
            if (tone >= 0)
            {
                int at = TonePosition(word);
                if (at < 0)
                {
                    return null;
                }
                int row = Row(word[at]);
                bool undo = Vowels[row].IndexOf(char.ToLowerInvariant(word[at])) == tone;
                if (undo && tone == 0)
                {
                    return null;
                }
                word[at] = Case(Vowels[row][undo ? 0 : tone], word[at]);
                return new string(word) + (undo ? keyChar.ToString() : "");
            }
            for (int i = word.Length - 1; i >= 0; i--)
            {
                int row = Row(word[i]);
                int shaped = row < 0 ? -1 : Reshape(key, row);
                if (shaped < 0)
                {
                    continue;
                }
                bool undo = shaped == Plain[row];
                word[i] = ToRow(word[i], shaped);
                if (key == 'w' && Plain[row] == 6 && i > 0 && Row(word[i - 1]) >= 0 && Plain[Row(word[i - 1])] == 9)
                {
                    word[i - 1] = ToRow(word[i - 1], undo ? 9 : 10);
                }
                return new string(word) + (undo ? keyChar.ToString() : "");
            }
            return null;
        }

        /// <summary>
        /// The row a shape key turns a vowel's row into: its shape, or back to its plain row when it has that shape already;
        /// -1 when the key does not shape that vowel.
        /// </summary>
        private static int Reshape(char key, int row)
        {
            int plain = Plain[row];
            int target = -1;
            if (key == 'a' && plain == 0) target = 2;
            else if (key == 'e' && plain == 3) target = 4;
            else if (key == 'o' && plain == 6) target = 7;
            else if (key == 'w' && plain == 0) target = 1;
            else if (key == 'w' && plain == 6) target = 8;
            else if (key == 'w' && plain == 9) target = 10;
            return target == row ? plain : target;
        }

        /// <summary>
        /// The vowel in the given row, keeping the tone and case of the letter it replaces.
        /// </summary>
        private static char ToRow(char letter, int row)
        {
            return Case(Vowels[row][Vowels[Row(letter)].IndexOf(char.ToLowerInvariant(letter))], letter);
        }

        /// <summary>
        /// Where the tone goes: on the shaped vowel (ơ in ươ), else the only vowel, else the last vowel before a final
        /// consonant, else the next-to-last vowel; the u of qu and the i of gi before another vowel are not counted.
        /// </summary>
        private static int TonePosition(char[] word)
        {
            List<int> vowels = new List<int>();
            for (int i = 0; i < word.Length; i++)
            {
                if (Row(word[i]) >= 0)
                {
                    vowels.Add(i);
                }
            }
            if (vowels.Count > 1 && vowels[0] == 1 && "qg".IndexOf(char.ToLowerInvariant(word[0])) >= 0 && "ui".IndexOf(char.ToLowerInvariant(word[1])) >= 0)
            {
                vowels.RemoveAt(0);
            }
            if (vowels.Count == 0)
            {
                return -1;
            }
            for (int i = vowels.Count - 1; i >= 0; i--)
            {
                int row = Row(word[vowels[i]]);
                if (row != Plain[row])
                {
                    return vowels[i];
                }
            }
            int last = vowels[vowels.Count - 1];
            return vowels.Count == 1 || last < word.Length - 1 ? last : vowels[vowels.Count - 2];
        }

        private static int Row(char letter)
        {
            char lower = char.ToLowerInvariant(letter);
            for (int row = 0; row < Vowels.Length; row++)
            {
                if (Vowels[row].IndexOf(lower) >= 0)
                {
                    return row;
                }
            }
            return -1;
        }

        private static char Case(char letter, char like)
        {
            return char.IsUpper(like) ? char.ToUpperInvariant(letter) : letter;
        }
    }
}
