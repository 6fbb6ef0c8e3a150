using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace REX.Common.Engine.Controls
{
    /// <summary>
    /// Label that draws engineering symbols: "{..}" is a subscript, "{^..}" a superscript, and "@"
    /// draws the next single character in the Symbol font. Braces nest, and each "}" restores the
    /// size and baseline saved by its "{".
    /// </summary>
    public class REXIndexLabel : Label
    {
        private bool leftAlign;
        private double indexCoeff = 0.9d;

        public REXIndexLabel()
        {
            // Painting positions text from Width and Height, so the size has to stay fixed.
            this.AutoSize = false;
        }

        [System.ComponentModel.Description("describes text align (right and left available)")]
        [System.ComponentModel.Category("Appearance")]
        public bool LeftAlign
        {
            get { return leftAlign; }
            set { leftAlign = value; Invalidate(); }
        }

        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                // This checks for a backslash followed by the letter n, not for a newline
                // character.
                if (value.Contains("\\n"))
                    throw new Exception("Break line not valid");
               
                base.Text = value;
            }
        }

        [System.ComponentModel.Browsable(false)]
        public override bool AutoSize
        {
            get
            {
                return base.AutoSize;
            }
            set
            {
                
                // The value passed in is ignored, so AutoSize always stays false.
                base.AutoSize = false;
                
            }
        }

        [System.ComponentModel.Browsable(false)]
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

        [System.ComponentModel.Description("describes proportion between index and it's parent")]
        [System.ComponentModel.Category("Appearance")]
        public double IndexCoeff
        {
            get { return indexCoeff; }
            // Values from 0.1 to 1 inclusive are accepted. Anything else throws before the field
            // or the drawing changes.
            set { if (value < 0.1 || value > 1) throw new Exception("Coeff must be (0.1;1)"); indexCoeff = value; Invalidate(); }
        }

        /// <summary>
        /// Right-aligned text takes two passes. The first only measures and returns the total
        /// width, and the second draws starting at Width minus that width. Left-aligned text is
        /// drawn in the first pass.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            //measure the text (left aligned text is drawn right away)
            float width = DrawString(e.Graphics, 0f, leftAlign);

            //right aligned text is drawn from the right edge
            if (!leftAlign)
                DrawString(e.Graphics, this.Width - width, true);
        }

        #region Пипец
        //strings draw memo
        private float DrawString(Graphics g, float where, bool RealDrawing)
        {
            //needed to be drawn
            char[] chars = Text.ToCharArray();

            //Where to start
            float start_X = where;
            // This centres one line vertically using integer halves. For example, Height 21 and
            // font height 15 give 10 - 7 = 3.
            float start_Y = this.Height / 2 - this.Font.Height/2;

            //font height
            float baseheight = this.Font.Height;

            //font height of the text acquired so far
            float char_font = this.Font.Height;

            //stack
            Stack<float> stack_fonts = new Stack<float>();
            
            //so far acquired
            string toDraw = "";

            // This is set by "@". Because it forces a flush after every character, only the one
            // character after "@" uses the Symbol font before line 248 clears it.
            bool haveToDrawWithSymbol=false;

            Stack<string> command_stack = new Stack<string>();

            // The three stacks are pushed together on "{" and popped together on "}". For a
            // subscript with height 16 and coefficient 0.9, the new height is 14.4 and the
            // baseline moves by 16 - 11.52 = +4.48. A superscript moves it by -4.48 instead.
            Stack<float> stack_start_y = new Stack<float>();


            //start draw process
            for (int i = 0; i < chars.Length; i++)
            {
                //font height of the acquired text is the current font height
                char_font = baseheight;
                //where the acquired text is drawn
                float start_Y_local = start_Y;

                //control symbol { - was found
                if (chars[i] == '{')
                {
                    //not enough symbols...must be...
                    if (i >= chars.Length - 1) 
                        break; //very bad

                    //current font to stack
                    stack_fonts.Push(baseheight);
                    //current start_y to stack
                    stack_start_y.Push(start_Y);

                    //we found ^ or [        {^..} ,{[..}
                    if (chars[i + 1]!='^')
                    {
                        //go down 
                        start_Y += baseheight;
                        //calculate new font height
                        baseheight = (float)(indexCoeff*baseheight);
                        //go up, where new subscripting word must be places
                        start_Y -= (float)(baseheight * 0.8);
                        //push command on stack
                        command_stack.Push("{");
                    }
                    else
                    {
                        //we need the same ^ - symbol..rather then [ or {
                        //go up
                        start_Y -= baseheight;
                        //calculate new font height
                        baseheight = (float)(indexCoeff * baseheight);
                        //go down, where new subscripting word must be places
                        start_Y += (float)(baseheight * 0.8);
                        //push command on stack
                        command_stack.Push("^");
                        //skip parsed symbol
                        i++;
                    }

                    //if there are words acquired - draw them, else - let's keep going
                    if (toDraw == "")
                        continue;
                }
                //found control symbol }
                else if (chars[i] == '}')
                {
                    //hmmm... unexpected!
                    if (command_stack.Count == 0 && stack_fonts.Count == 0)
                        continue; //it's ok...skip

                    //get command
                    string command = command_stack.Pop();
                    //get prev. font hegith
                    float prevFont = stack_fonts.Pop();
                    //get prev. start_y
                    float prev_start_y = stack_start_y.Pop();

                    //execute
                    if (command == "{")
                    {
                        //restore start
                        start_Y = prev_start_y;
                        //restore font height
                        baseheight = prevFont;
                    }
                    else
                        if (command == "^")
                        {
                            //restore start
                            start_Y = prev_start_y;
                            //restore font height
                            baseheight = prevFont;
                        }

                    //if there is nothing to be drawn - skip symbol
                    if (toDraw == "")
                        continue;
                }
                else if (chars[i] == '@')
                {
                    // If text is pending, it falls through and is flushed in the current font
                    // first, and line 284 then sets the flag for the next character.
                    if (toDraw == "")
                    {
                        haveToDrawWithSymbol = true;
                        continue; //skip
                    }
                }
                else
                {
                    //acqire text
                    toDraw += chars[i].ToString();

                    //if there is 
                    //1) more symbols
                    //2) and we dont't need to draw special symbol
                    //continue
                    if (i < chars.Length-1 && !haveToDrawWithSymbol)
                        continue;
                }

                //else draw what was aacquired

                //prepare to draw
                Font forTest = this.Font;
                //нарастающий в геометрической прогрессии шрифт
                float fsiz = char_font / this.Font.Height * this.Font.Size;

                // char_font and start_Y_local were captured at the top of this iteration, so text
                // flushed by a brace keeps the size and baseline that applied before that brace.
                // The point size scales with height: Size 12, height 19 and run height 17.1 give
                // 10.8.
                if (haveToDrawWithSymbol)
                {
                    forTest = new Font("Symbol", fsiz, this.Font.Style, this.Font.Unit);

                    // Symbol glyphs are raised by a share of their size: 10% above 15, 4% from 9
                    // to 15, and 6% below that. A size of 20 is raised by 2.
                    if (fsiz > 15)
                        start_Y_local -= (float)(0.1 * fsiz);
                    else
                        if (fsiz > 9 && fsiz <= 15)
                            start_Y_local -= (float)(0.04 * fsiz);
                        else
                            start_Y_local -= (float)(0.06 * fsiz);

                    haveToDrawWithSymbol = false;

                }
                else
                    forTest = new Font(this.Font.Name, fsiz, this.Font.Style, this.Font.Unit);
                //размер строки
                float need_width_current = GetTextSize(toDraw, this, forTest).Width;

                //казалось бы... для проверьки
                //!<!здесь минимум 2 проверки.Формально - должны быть равны
                //1)
                string smth = "";
                // The run is measured doubled and halved. If each measurement adds a fixed margin,
                // smesh equals minus half that margin. For example, a single width of 30 and a
                // double width of 56 give 28 - 30 = -2.
                for (int j = 0; j < 2; j++)
                    smth += toDraw;
                //размер строки * 2
                float need_width_full = GetTextSize(smth, this, forTest).Width;
                
                //величины - должны быть равны (примерно)
                //1)
                float val1 = need_width_full / 2;
                //2
                float val2 = GetTextSize(toDraw, this, forTest).Width;
                //ПРОВЕРКА
                float smesh = val1 - val2;
                

                // Disabled labels are drawn in the system grey text colour.
                Color drawColor = this.Enabled ? this.ForeColor : SystemColors.GrayText;

                // The advance below also happens when nothing is drawn, so the measuring pass
                // returns the same width as the drawing pass.
                if (RealDrawing)
                    //DRAW
                    g.DrawString(toDraw, forTest, new SolidBrush(drawColor), start_X, start_Y_local);

                toDraw = "";

                //if current symbol must be with symbol
                //then is_symbol must be TRUE
                if (chars[i] == '@')
                    haveToDrawWithSymbol = true;

                // Runs are placed one after another. Vertical offsets come only from
                // start_Y_local.
                start_X += need_width_current + smesh;

            }

            // This is the X after the last run, which equals the total width when drawing starts
            // at 0.
            return start_X;
        }
        #endregion Пипец



        /// <summary>
        /// This creates a Graphics for the control's window on every call, and reading Handle
        /// creates the window if it does not exist yet. Painting calls it three times per flushed
        /// run.
        /// </summary>
        public static SizeF GetTextSize(string in_Text, Control in_c, Font in_Font)
        {

            System.Drawing.SizeF toRet;
            System.Drawing.Graphics g = System.Drawing.Graphics.FromHwnd(in_c.Handle);
            System.Drawing.StringFormat stringFormat = new System.Drawing.StringFormat(System.Drawing.StringFormat.GenericTypographic);
            toRet = g.MeasureString(in_Text, in_Font);
            g.Dispose();
            return toRet;
        }
    }

    
}
