/*
 * Tests the memorial form against registry keys of its own, checking its defaults, settings saved
 * on close, the point list and perimeter, point renaming and resizing. The constructor points
 * MICREG and MEMREG to test keys and clears them, so each test starts with no polygon and no saved
 * choices. The form reads the registry while loading, so Quadrado must write its square before
 * Abre shows the form.
 */
using System.Drawing;
using MEMORIAL;
using Microsoft.Win32;
using Xunit;

namespace MEMORIALGERAL.Tests
{
    public class FormMEMORIALTests
    {
        public FormMEMORIALTests()
        {
            // The tests keep keys of their own, so the user's choices and polygon stay as they are.
            ModMEMORIAL.MICREG = @"Software\MEMORIALTESTE";
            ModMEMORIAL.MEMREG = @"Software\MEMORIALTESTE\MEMORIAL";
            // MEMREG lies under MICREG, so this one delete clears both the polygon and the saved
            // choices.
            Registry.CurrentUser.DeleteSubKeyTree(ModMEMORIAL.MICREG, false);
        }

        private static FormMEMORIAL Abre()
        {
            FormMEMORIAL F = new FormMEMORIAL();
            // Showing the form raises Load, which fills the combos, reads and saves the registry
            // values and records the layout.
            F.Show();
            return F;
        }

        // A square of 100 m sides, left where the parent program leaves it.
        private static void Quadrado()
        {
            // Corners in N,E are (0,0), (100,0), (100,100) and (0,100), so the legs have azimuths
            // 0°, 90°, 180° and 270°.
            string[] N = { "0", "100", "100", "0" }, E = { "0", "0", "100", "100" };
            using (RegistryKey K = Registry.CurrentUser.CreateSubKey(ModMEMORIAL.MICREG))
            {
                // NPT 4 makes the form hold five points, the fifth repeating V-01.
                K.SetValue("NPT", 4);
                for (int I = 0; I < 4; I++)
                {
                    K.SetValue("PONTO" + I, "V-0" + (I + 1));
                    K.SetValue("N" + I, N[I]);
                    K.SetValue("E" + I, E[I]);
                }
            }
        }

        [Fact]
        public void Start_ShowsDefaultsAndTheCombosSetTheirValues()
        {
            using (FormMEMORIAL F = Abre())
            {
                Assert.Equal(new[] { "51", "S", "2000", "A0", "SIRGAS2000", "3", "3", "0", "GERAL" }, new[] { F.ComboBox4.Text,
                    F.ComboBox3.Text, F.ComboBox5.Text, F.ComboBox6.Text, F.ComboBox7.Text, F.ComboBox8.Text, F.ComboBox9.Text, F.ComboBox11.Text, F.ComboBox10.Text });
                Assert.Empty(F.LBPONTOS.Items);
                Assert.Equal("0,000", F.TXTPERIMETRO.Text);
                // With no polygon, XNPT is 0, so choosing a point type renames nothing.
                F.ComboBox1.SelectedIndex = 0;
                // Typed text matches no item, so SelectedIndex stays -1 and TXTSITUACAO is left
                // empty.
                F.ComboBox2.Text = "Rio";
                Assert.Equal("", F.TXTSITUACAO.Text);
                F.ComboBox2.SelectedIndex = 1;
                Assert.Equal(" na margem esquerda do Córrego XXXX ", F.TXTSITUACAO.Text);
                F.ComboBox7.SelectedIndex = 0;
                Assert.Equal("SAD-69", F.XDATUM);
                Assert.Equal(0, F.IDATUM);
            }
        }

        [Fact]
        public void Settings_SavedOnCloseOverrideTheDefaultsAtTheNextStart()
        {
            using (FormMEMORIAL F = Abre())
            {
                // Load already writes the settings back, so the default scale is saved before any
                // close.
                Assert.Equal("2000", Registry.CurrentUser.OpenSubKey(ModMEMORIAL.MEMREG).GetValue("ESCALA"));
                F.ComboBox5.Text = "5000";
                F.ComboBox7.Text = "WGS-84";
                F.Close();
            }
            // At this start, the values saved on close override the defaults, and selecting the
            // saved datum sets XDATUM and IDATUM.
            using (FormMEMORIAL F = Abre())
            {
                Assert.Equal("5000", F.ComboBox5.Text);
                Assert.Equal("WGS-84", F.XDATUM);
                Assert.Equal(2, F.IDATUM);
            }
        }

        [Fact]
        public void Polygon_ListsAzimuthsDistancesAndPerimeterWithTheDigitsChosen()
        {
            Quadrado();
            using (FormMEMORIAL F = Abre())
            {
                Assert.Equal(5, F.LBPONTOS.Items.Count);
                Assert.Matches("^V-02 .* 100,000 .* 0,000 .* 90°00'00\" .* 100,000$", F.LBPONTOS.Items[1].ToString());
                Assert.StartsWith("V-01", F.LBPONTOS.Items[4].ToString());
                Assert.Equal("400,000", F.TXTPERIMETRO.Text);
                // "1" is index 1, so NCDD is 1; "-1" is index 0, so NCDA is -1 and azimuths stop
                // at whole minutes.
                F.ComboBox8.Text = "1";
                F.ComboBox11.Text = "-1";
                Assert.Equal("400,0", F.TXTPERIMETRO.Text);
                // Item 3 is the leg from (0,100) back to (0,0): Atan2 gives -90°, and adding 360
                // gives 270°.
                Assert.EndsWith("270°00'  D        100,0", F.LBPONTOS.Items[3].ToString());
            }
        }

        [Fact]
        public void PointType_RenamesTheChosenPointAndTheClosingOne()
        {
            Quadrado();
            using (FormMEMORIAL F = Abre())
            {
                F.LBPONTOS.SelectedIndex = 0;
                F.ComboBox1.Text = "X";
                Assert.Equal("V-01", F.XPONTO[0]);
                // Index 0 is "M-Marco", whose first letter replaces the V; since point 0 is
                // chosen, the closing point at index 4 gets the same name.
                F.ComboBox1.SelectedIndex = 0;
                Assert.Equal("M-01", F.XPONTO[0]);
                Assert.StartsWith("M-01", F.LBPONTOS.Items[4].ToString());
            }
        }

        [Fact]
        public void Resize_ScalesTheControlsFromTheirRecordedBounds()
        {
            using (FormMEMORIAL F = Abre())
            {
                Rectangle R = F.LBPONTOS.Bounds;
                Size S = F.Size;
                // Doubling both sides doubles every recorded bound exactly, because each product
                // is divided by the recorded size.
                F.Size = new Size(S.Width * 2, S.Height * 2);
                Assert.Equal(new Rectangle(R.X * 2, R.Y * 2, R.Width * 2, R.Height * 2), F.LBPONTOS.Bounds);
                F.Size = S;
                Assert.Equal(R, F.LBPONTOS.Bounds);
            }
        }
    }
}
