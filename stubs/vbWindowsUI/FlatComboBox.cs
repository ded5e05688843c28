// Stand-in for vbWindowsUI's FlatComboBox (no package to be had here): a combo box drawn flat.
using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;

namespace vbWindowsUI
{
    public class FlatComboBox : ComboBox
    {
        public FlatComboBox()
        {
            FlatStyle = FlatStyle.Flat;
        }

        // The screens bind a data set with members "Table.COLUMN"; Mono's list controls do not
        // follow that path, so the combo is bound to the table itself with the column names.
        protected override void OnDisplayMemberChanged(EventArgs e)
        {
            base.OnDisplayMemberChanged(e);
            SeguirTabla();
        }

        protected override void OnValueMemberChanged(EventArgs e)
        {
            base.OnValueMemberChanged(e);
            SeguirTabla();
        }

        // The screens select an item by a key of another type (Val(...), a Double, for a NUMERIC
        // column); Windows' binding converts the key to the column's type before it looks, Mono's
        // compares the objects as they come.
        public new object SelectedValue
        {
            get { return base.SelectedValue; }
            set
            {
                PropertyDescriptor p = DataManager == null || ValueMember == "" ? null : DataManager.GetItemProperties().Find(ValueMember, true);
                if (p != null && value is IConvertible && value.GetType() != p.PropertyType) value = Convert.ChangeType(value, p.PropertyType);
                base.SelectedValue = value;
            }
        }

        private void SeguirTabla()
        {
            DataTable tabla = DataSource as DataTable;
            if (tabla != null)
            {
                if (DisplayMember.StartsWith(tabla.TableName + ".")) DisplayMember = Columna(DisplayMember);
                if (ValueMember.StartsWith(tabla.TableName + ".")) ValueMember = Columna(ValueMember);
                return;
            }
            DataSet ds = DataSource as DataSet;
            if (ds == null) return;
            string miembro = ValueMember != "" ? ValueMember : DisplayMember;
            int punto = miembro.IndexOf('.');
            if (punto <= 0 || !ds.Tables.Contains(miembro.Substring(0, punto))) return;
            string mostrar = Columna(DisplayMember), valor = Columna(ValueMember);
            DataSource = ds.Tables[miembro.Substring(0, punto)];
            DisplayMember = mostrar;
            ValueMember = valor;
        }

        private static string Columna(string miembro)
        {
            return miembro.Substring(miembro.IndexOf('.') + 1);
        }
    }
}
