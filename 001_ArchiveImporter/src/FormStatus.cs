using System;
using System.Windows.Forms;

namespace Archive_Importer
{
    public partial class FormStatus : Form
    {
        private String strLast;

        public FormStatus()
        {
            InitializeComponent();
            Init();
        }
        /// <summary>
        /// Starts the list afresh, as for a new window; TouchImport's Status reuses one window.
        /// </summary>
        public void Init()
        {
            ListBox1.Items.Clear();
            Add_Item("Importing Beltarix Pos");
            Button1.Visible = false;
        }
        /// <summary>
        /// Remembers the message so Update_Item can rewrite this line, e.g. "(1) - x.dbf ...." plus
        /// " " plus "Complete".
        /// </summary>
        public void Add_Item(String Message)
        {
            this.ListBox1.Items.Add(Message);
            this.ListBox1.SelectedIndex = this.ListBox1.Items.Count - 1;
            strLast = Message;
            Application.DoEvents();
        }
        public void Update_Item(String sep, String text)
        {
            ListBox1.Items[ListBox1.Items.Count - 1] = strLast+sep+text;
            Application.DoEvents();
        }
        /// <summary>
        /// ShowDialog fails on a visible form, so the form is hidden first. The call then blocks
        /// until FINISHED closes it.
        /// </summary>
        public void Finish()
        {
            this.Visible = false;
            // Mono's ShowDialog leaves a form that was already shown disabled; a fresh handle lets FINISHED work.
            DestroyHandle();
            Button1.Visible = true;
            this.ShowDialog();
            this.BringToFront();
        }

        private void Button1_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
