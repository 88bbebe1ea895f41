/*
 * Collects a one-line comment: OK stores the text box contents and sets the flag, Cancel clears
 * it, and both only hide the form so OK and Text can be read afterwards.
 */
using System;
using System.Windows.Forms;

namespace SpectrumOffline
{
    public partial class InputBox : Form
    {
        private string _ret_val;
        private bool _ok;
        public InputBox()
        {
            InitializeComponent();
        }

        private void btn_ok_Click(object sender, EventArgs e)
        {
            _ret_val = txt_comment.Text;
            _ok = true;
            this.Hide();
        }

        private void btn_cancel_Click(object sender, EventArgs e)
        {
            _ok = false;
            this.Hide();
        }

        public bool OK
        {
            get
            {
                return _ok;
            }
        }

        /// <summary>
        /// Shadows Form.Text and stays null until OK has been clicked.
        /// </summary>
        public string Text
        {
            get
            {
                return _ret_val;
            }
        }

        private void InputBox_Activated(object sender, EventArgs e)
        {
            txt_comment.Focus();
        }
    }
}
