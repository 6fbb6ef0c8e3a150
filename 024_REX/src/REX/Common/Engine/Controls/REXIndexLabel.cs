/*
 * Draws a label's text with nested subscripts written as {…} and superscripts written as {^…}, and
 * draws single @-prefixed characters in the Symbol font. OnPaint walks the text with PaintText,
 * which tracks size and baseline on stacks, draws each collected run and returns the final x. For
 * right alignment the first pass only measures, and a second pass draws starting from Width minus
 * that measured width. Auto-sizing is locked off and line breaks are rejected.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;

namespace REX.Common.Engine.Controls
{
    public class REXIndexLabel : Label
    {
        /// <summary>
        /// False by default, so text is right-aligned unless this is set.
        /// </summary>
        private bool leftAlign;
        /// <summary>
        /// Each nesting level scales the height by this factor: 0.9 gives 90% at one level and 81%
        /// at two.
        /// </summary>
        private double indexCoeff = 0.9;


        public REXIndexLabel() : base()
        {
            base.AutoSize = false;
        }

        #region Core

        [Category("Appearance")]
        [Description("describes text align (right and left available)")]
        public bool LeftAlign
        {
            get { return this.leftAlign; }
            set { this.leftAlign = value; this.Invalidate(); }
        }

        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                // The verbatim string matches a literal backslash followed by n, not a newline
                // character.
                if (value.Contains(@"\n"))
                    throw new Exception("Break line not valid");
                base.Text = value;
            }
        }



        #endregion Core

        #region Hide

        [Browsable(false)]
        public override bool AutoSize
        {
            get
            {
                return base.AutoSize;
            }
            set
            {
                // Any assigned value is ignored, because PaintText does its own layout inside the
                // fixed size.
                base.AutoSize = false;
            }
        }

        [Browsable(false)]
        public override ContentAlignment TextAlign
        {
            get
            {
                return base.TextAlign;
            }
            set
            {
                base.TextAlign = value;
            }
        }

        #endregion Hide

        [Description("describes proportion between index and it's parent")]
        [Category("Appearance")]
        public double IndexCoeff
        {
            get { return this.indexCoeff; }
            set
            {
                // Values from 0.1 to 1 inclusive are accepted.
                if (value < 0.1 || value > 1)
                    throw new Exception("Coeff must be (0.1;1)");

                this.indexCoeff = value;
                this.Invalidate();
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            // With left alignment this pass draws; otherwise it only measures, and the second pass
            // starts at Width minus the measured end so the text finishes at the right edge.
            float st = PaintText(e.Graphics, 0, this.leftAlign);
            if (!this.leftAlign)
                PaintText(e.Graphics, this.Width - st, true);
        }

        private float PaintText(Graphics g, float start, bool dotext)
        {
            char[] ct = this.Text.ToCharArray();

            float CurX = start;
            // The baseline starts where a full-size line is vertically centred.
            float CurY = this.Height / 2 - this.Font.Height / 2;
            float IndexCoeff = this.Font.Height;

            float PrCurSize = this.Font.Height;
            Stack<float> PrCurSizes = new Stack<float>();
            Stack<string> PrBrkts = new Stack<string>();
            Stack<float> PrCurPoses = new Stack<float>();

            string buf = "";

            bool symbol = false;

            for (int i = 0; i < ct.Length; i++)
            {
                // The run height is captured before a bracket changes PrCurSize, so text gathered
                // before a bracket is drawn at the previous size.
                IndexCoeff = PrCurSize;
                float CurrCurY = CurY;
                if (ct[i] == '{')
                {
                    // A '{' as the last character ends painting.
                    if (i >= ct.Length - 1)
                        break;

                    PrCurSizes.Push(PrCurSize);
                    PrCurPoses.Push(CurY);
                    if (ct[i + 1] != '^')
                    {
                        // Subscript: move down one current height, shrink, then move up 0.8 of the
                        // new height; height 20 with coeff 0.9 gives size 18 and a net drop of 20
                        // - 14.4 = 5.6.
                        CurY += PrCurSize;
                        PrCurSize = (float)(indexCoeff * PrCurSize);
                        CurY -= (float)(PrCurSize * 0.8);
                        PrBrkts.Push("{");
                        if (buf == "")
                            continue;
                    }
                    else
                    {
                        // Superscript mirrors this, giving a net rise of 5.6 for the same numbers;
                        // i also skips the '^'.
                        CurY -= PrCurSize;
                        PrCurSize = (float)(indexCoeff * PrCurSize);
                        CurY += (float)(PrCurSize * 0.8);
                        PrBrkts.Push("^");
                        i += 1;
                        if (buf == "")
                            continue;
                    }
                }
                else if (ct[i] == '}')
                {
                    // A '}' with nothing open is ignored.
                    if (PrBrkts.Count == 0 && PrCurSizes.Count == 0)
                        continue;

                    string sz = PrBrkts.Pop();
                    float szz = PrCurSizes.Pop();
                    float szsz = PrCurPoses.Pop();

                    if (sz == "{")
                    {
                        CurY = szsz;
                        PrCurSize = szz;

                        // Pending text falls through and is drawn at the inner size and position
                        // captured at the top of this iteration.
                        if (buf == "")
                            continue;
                    }
                    else if (sz == "^")
                    {
                        CurY = szsz;
                        PrCurSize = szz;
                        if (buf == "")
                            continue;
                    }
                }
                else if (ct[i] == '@')
                {
                    // '@' with an empty buffer marks the next character for the Symbol font; after
                    // pending text, the text is drawn first and the flag is set afterwards.
                    if (buf == "")
                    {
                        symbol = true;
                        continue;
                    }
                }
                else
                {
                    buf += ct[i];
                    // Characters build up until a control character or the end of text; in symbol
                    // mode each character is drawn on its own.
                    if (i < ct.Length - 1 && !symbol)
                        continue;
                }

                Font font = this.Font;

                // Point size is scaled by run height over full height; two levels at 0.9 give 81%
                // of the font size.
                float dynFontSize = IndexCoeff / this.Font.Height * this.Font.Size;
                if (symbol)
                {
                    font = new Font("Symbol", dynFontSize, this.Font.Style, this.Font.Unit);
                    // Raises symbol glyphs by a size-dependent fraction: 10% above 15, 4% above 9
                    // up to 15, and 6% otherwise.
                    if (dynFontSize > 15)
                        CurrCurY -= (float)(0.1 * dynFontSize);
                    else
                        if (dynFontSize > 9 && dynFontSize <= 15)
                            CurrCurY -= (float)(0.04 * dynFontSize);
                        else
                            CurrCurY -= (float)(0.06 * dynFontSize);
                    symbol = false;
                }
                else
                    font = new Font(this.Font.Name, dynFontSize, this.Font.Style, this.Font.Unit);

                var strangeSize = GetTextSize(buf, this, font);
                float Xwide = strangeSize.Width;
                string largest = "";
                for (int j = 0; j < 2; j++)
                    largest += buf;

                var tSize = GetTextSize(largest, this, font);
                float XwideL = tSize.Width;

                float Xwide2 = GetTextSize(buf, this, font).Width;
                // Xwide plus Xwide3 equals half the width of the run measured twice, so the
                // padding MeasureString adds around a string counts only half per run.
                float Xwide3 = XwideL / 2 - Xwide2;

                Color FCol = this.Enabled ? this.ForeColor : SystemColors.GrayText;

                // In a measuring pass nothing is drawn, but CurX still advances.
                if (dotext)
                    g.DrawString(buf, font, new SolidBrush(FCol), CurX, CurrCurY);

                buf = "";

                if (ct[i] == '@')
                    symbol = true;

                CurX += Xwide + Xwide3;
            }
            return CurX;
        }

        public static SizeF GetTextSize(string in_Text, Control in_c, Font in_Font)
        {
            SizeF size;
            // Reading Handle creates the control's window handle if it does not exist yet.
            using (Graphics gMeasure = Graphics.FromHwnd(in_c.Handle))
            {
                StringFormat format = new StringFormat(StringFormat.GenericTypographic);
                size = gMeasure.MeasureString(in_Text, in_Font);
                gMeasure.Dispose();
            }
            return size;
        }
    }
}
