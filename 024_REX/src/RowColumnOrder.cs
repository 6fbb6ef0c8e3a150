/*
 * RowColumnOrder numbers Rows and Columns from 1, so a zero default matches neither member.
 */
using System.Windows.Forms;
using REX.Common.Robot.Tools;


enum RowColumnOrder
{
    Rows = 1,
    Columns = 2,
}
