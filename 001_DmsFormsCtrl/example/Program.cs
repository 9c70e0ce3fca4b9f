using System;
using System.Windows.Forms;

namespace DmsFormsCtrl.Example
{
    /// <summary>
    /// A form built on FormCtrl: Enter moves focus to the next text box, Escape to the previous one.
    /// </summary>
    public class ExampleForm : FormCtrl
    {
        public ExampleForm()
        {
            this.Text = "FormCtrl example";
            this.MoveFocusNextKey = Keys.Enter;
            this.MoveFocusPrevKey = Keys.Escape;
            for (int i = 0; i < 4; i++)
            {
                TextBox txtBox = new TextBox();
                txtBox.Name = "textBox" + i;
                txtBox.Location = new System.Drawing.Point(20, 20 + i * 30);
                txtBox.TabIndex = i;
                this.Controls.Add(txtBox);
            }
        }

        [STAThread]
        static void Main()
        {
            Application.Run(new ExampleForm());
        }
    }
}
