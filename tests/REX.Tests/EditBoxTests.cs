using System;
using System.Windows.Forms;
using Autodesk.REX.Controls.Common;
using Autodesk.REX.Controls.CREXEditbox;
using REX.Common;
using Xunit;

namespace REX.Tests
{
    // The controls: an edit box keeps its value in the base unit and shows it in the display unit of
    // its category; a bad entry is refused and the value stays.
    public class EditBoxTests
    {
        [Fact]
        public void ValuesAreShownInDisplayUnitsAndStoredInBaseUnits()
        {
            Autodesk.REX.Common.REXContext context;
            REXDFM dfm = FixtureApplication.Start(out context).GetExtension().DFM;
            using (Form form = new Form())
            {
                EditBox box = new EditBox();
                form.Controls.Add(box);
                form.Show();
                dfm.AddUnitObject(box, REXUnits.EnumUnits.Dimensions_SectionDim, 1);

                dfm.SetDataBase(box, 0.25);
                Assert.Equal("250", box.Text);

                box.Text = "300";
                Assert.True(box.Commit());
                Assert.Equal(0.3, dfm.GetDataBase(box), 9);

                box.Text = "12a";
                Assert.Equal(EControlState.Error, box.GetState());
                Assert.False(box.Commit());
                Assert.Equal("300", box.Text);
                Assert.Equal(0.3, dfm.GetDataBase(box), 9);

                // a range in base units refuses too
                dfm.SetBaseMinValue(box, true, 0.5);
                box.Text = "400";
                Assert.False(box.Commit());
                Assert.Equal(0.3, dfm.GetDataBase(box), 9);
            }
        }
    }
}
