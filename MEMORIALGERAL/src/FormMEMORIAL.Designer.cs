using System.Drawing;
using System.Windows.Forms;

namespace MEMORIALGERAL
{
    partial class FormMEMORIAL
    {
        internal ComboBox ComboBox1, ComboBox2, ComboBox3, ComboBox4, ComboBox5, ComboBox6,
            ComboBox7, ComboBox8, ComboBox9, ComboBox10, ComboBox11;
        internal TextBox TXTPONTO, TXTSITUACAO, TXTPERIMETRO;
        internal ListBox LBPONTOS;

        public FormMEMORIAL()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            ComboBox10 = new ComboBox { Location = new Point(12, 12), Width = 600 };
            ComboBox3 = new ComboBox { Location = new Point(12, 40), Width = 50 };
            ComboBox3.Items.AddRange(new object[] { "N", "S" });
            ComboBox4 = new ComboBox { Location = new Point(70, 40), Width = 60 };
            ComboBox7 = new ComboBox { Location = new Point(138, 40), Width = 140 };
            ComboBox5 = new ComboBox { Location = new Point(286, 40), Width = 80 };
            ComboBox6 = new ComboBox { Location = new Point(374, 40), Width = 70 };
            ComboBox11 = new ComboBox { Location = new Point(12, 68), Width = 50 };
            ComboBox8 = new ComboBox { Location = new Point(70, 68), Width = 60 };
            ComboBox9 = new ComboBox { Location = new Point(138, 68), Width = 60 };
            TXTPERIMETRO = new TextBox { Location = new Point(206, 68), Width = 160, ReadOnly = true };
            ComboBox1 = new ComboBox { Location = new Point(12, 96), Width = 110 };
            TXTPONTO = new TextBox { Location = new Point(130, 96), Width = 100 };
            ComboBox2 = new ComboBox { Location = new Point(238, 96), Width = 160 };
            TXTSITUACAO = new TextBox { Location = new Point(12, 124), Width = 600 };
            LBPONTOS = new ListBox { Location = new Point(12, 152), Size = new Size(600, 260), IntegralHeight = false, Font = new Font(FontFamily.GenericMonospace, 9) };

            ComboBox1.TextChanged += ComboBox1_TextChanged;
            ComboBox2.TextChanged += ComboBox2_TextChanged;
            ComboBox3.SelectedIndexChanged += ComboBox3_SelectedIndexChanged;
            ComboBox7.SelectedIndexChanged += ComboBox7_SelectedIndexChanged;
            ComboBox8.SelectedIndexChanged += ComboBox8_SelectedIndexChanged;
            ComboBox9.SelectedIndexChanged += ComboBox9_SelectedIndexChanged;
            ComboBox11.SelectedIndexChanged += ComboBox11_SelectedIndexChanged;
            LBPONTOS.SelectedIndexChanged += LBPONTOS_SelectedIndexChanged;

            Controls.AddRange(new Control[] { ComboBox10, ComboBox3, ComboBox4, ComboBox7, ComboBox5, ComboBox6,
                ComboBox11, ComboBox8, ComboBox9, TXTPERIMETRO, ComboBox1, TXTPONTO, ComboBox2, TXTSITUACAO, LBPONTOS });
            ClientSize = new Size(624, 424);
            Text = "MEMORIAL";
            Load += FormMEMORIAL_Load;
            Resize += FormMEMORIAL_Resize;
            FormClosing += FormMEMORIAL_FormClosing;
        }
    }
}
