/*
 * Moves focus between controls on a form when the user presses a configurable key: one key moves
 * forward and one moves back. Because KeyPreview is on, the form sees each key before the focused
 * control does. In OnKeyDown the form first raises MoveFocusNext or MoveFocusPrev with the active
 * control and a cancel flag. It moves focus only if no handler set that flag.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace DmsFormsCtrl
{
	/// <summary>
	/// Summary description for FormCtrl.
	/// </summary>
	public class FormCtrl : System.Windows.Forms.Form
    {
        /// <summary>
        /// Raised before focus moves backward; a handler sets Cancel to true to keep focus where it
        /// is.
        /// </summary>
        public event MoveFocusPrevEventHandler MoveFocusPrev;
        public  delegate void MoveFocusPrevEventHandler(Control ctlForm, ref bool Cancel);

        public event MoveFocusNextEventHandler MoveFocusNext;
        public delegate void MoveFocusNextEventHandler(Control ctlForm, ref bool Cancel);

        private System.ComponentModel.Container components;

		public FormCtrl()
		{
            // Created before InitializeComponent and released in Dispose.
            this.components = new System.ComponentModel.Container();

            //This call is required by the Windows.Forms Designer.
            InitializeComponent();
		}

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
                if(components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 12);
            this.ClientSize = new System.Drawing.Size(292, 266);
            this.Name = "NewForm";
            this.Text = "Form1";
            this.KeyPreview = true;
        }
        #endregion

        /// <summary>
        /// Forward key, Tab unless changed; checked before the backward key, so if both are set to
        /// the same key only forward moving happens.
        /// </summary>
        private System.Windows.Forms.Keys m_MoveFocusNextKey = System.Windows.Forms.Keys.Tab;
        [System.ComponentModel.DescriptionAttribute("フォーカスの移動に使うキーの設定。（次移動）"), System.ComponentModel.DefaultValue((int)System.Windows.Forms.Keys.Tab)]
        public System.Windows.Forms.Keys MoveFocusNextKey
        {
            get
            {
                return this.m_MoveFocusNextKey;
            }
            set
            {
                this.m_MoveFocusNextKey = value;
            }
        }

        private System.Windows.Forms.Keys m_MoveFocusPrevKey = System.Windows.Forms.Keys.Escape;
        [System.ComponentModel.DescriptionAttribute("フォーカスの移動に使うキーの設定。（前移動）"), System.ComponentModel.DefaultValue((int)System.Windows.Forms.Keys.Escape)]
        public System.Windows.Forms.Keys MoveFocusPrevKey
        {
            get
            {
                return this.m_MoveFocusPrevKey;
            }
            set
            {
                this.m_MoveFocusPrevKey = value;
            }
        }

        /// <summary>
        /// Keys other than the two configured ones pass straight to the base handler.
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            bool Cancel = false;  //フォーカスの移動を中止するか、しないかのフラグ
            Keys keyCode = e.KeyCode;

            //------ 次移動 ------
            if (keyCode == this.m_MoveFocusNextKey)
            {
                // Every subscribed handler gets the same Cancel variable, so a later handler can
                // overwrite what an earlier one set.
                if (this.MoveFocusNext != null) this.MoveFocusNext(this.ActiveControl, ref Cancel);
                // Moves only among tab-stop controls, including nested ones, without wrapping, so
                // at the last control focus stays put.
                if (!Cancel) this.SelectNextControl(this.ActiveControl, true, true, true, false);
            }
            //------ 前移動 ------
            else if (keyCode == this.m_MoveFocusPrevKey)
            {
                if (this.MoveFocusPrev != null) this.MoveFocusPrev(this.ActiveControl, ref Cancel);
                if (!Cancel) this.SelectNextControl(this.ActiveControl, false, true, true, false);
            }
            // Runs whether or not focus moved, so KeyDown subscribers still receive the key.
            base.OnKeyDown(e);
        }


        /// <param name="e">T:System.EventArgs</param>
        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
        }

        /// <param name="e">T:System.EventArgs</param>
        protected override void OnClosed(EventArgs e)
        {
            base.OnClosed(e);
        }

        /// <summary>
        /// Raises only MoveFocusNext and never moves focus itself; the caller reads Cancel
        /// afterwards.
        /// </summary>
        public void MoveFocus(Control ctlForm, ref bool Cancel)
        {
            if (this.MoveFocusNext != null)
            {
                this.MoveFocusNext(ctlForm, ref Cancel);
            }
        }
    }
}
