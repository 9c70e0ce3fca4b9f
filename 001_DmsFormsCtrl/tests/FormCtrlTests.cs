/*
 * Tests FormCtrl's keyboard focus handling on a form of three text boxes, with key presses fed
 * straight into OnKeyDown and focus starting on the first box. One test checks the focus order for
 * Tab and Escape, the other checks that a MoveFocusNext handler can cancel a move and that
 * MoveFocus raises that event.
 */
using System.Windows.Forms;
using DmsFormsCtrl;
using Xunit;

namespace DmsFormsCtrl.Tests
{
    public class FormCtrlTests
    {
        class KeyForm : FormCtrl
        {
            public TextBox[] Boxes = new TextBox[3];

            public KeyForm()
            {
                for (int i = 0; i < Boxes.Length; i++)
                {
                    Boxes[i] = new TextBox { TabIndex = i, Top = i * 30 };
                    Controls.Add(Boxes[i]);
                }
                // The form is shown before ActiveControl is set, so each test starts on the first
                // box.
                Show();
                ActiveControl = Boxes[0];
            }

            public void Press(Keys key) { OnKeyDown(new KeyEventArgs(key)); }
        }

        [Fact]
        public void DefaultTabAndEscapeMoveForwardWithoutWrappingAndBack()
        {
            using (var form = new KeyForm())
            {
                form.Press(Keys.Tab);
                Assert.Same(form.Boxes[1], form.ActiveControl);
                // Two more Tabs from the second box end on the third, so the press made on the
                // last box must not wrap to the first.
                form.Press(Keys.Tab);
                form.Press(Keys.Tab);
                Assert.Same(form.Boxes[2], form.ActiveControl);
                form.Press(Keys.Escape);
                Assert.Same(form.Boxes[1], form.ActiveControl);
            }
        }

        [Fact]
        public void CancelKeepsFocusAndMoveFocusOnlyRaisesNext()
        {
            using (var form = new KeyForm())
            {
                Control seen = null;
                int nextCount = 0;
                form.MoveFocusNext += (Control ctl, ref bool cancel) => { seen = ctl; nextCount++; cancel = true; };
                form.Press(Keys.Tab);
                Assert.Same(form.Boxes[0], seen);
                Assert.Same(form.Boxes[0], form.ActiveControl);

                bool cancelFlag = false;
                // Called directly, MoveFocus reaches the same handler, which raises the count to
                // two and sets the caller's flag.
                form.MoveFocus(form.Boxes[0], ref cancelFlag);
                Assert.Equal(2, nextCount);
                Assert.True(cancelFlag);
                Assert.Same(form.Boxes[0], form.ActiveControl);
            }
        }
    }
}
