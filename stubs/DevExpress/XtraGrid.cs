// Stand-in for the DevExpress grid, built on the Windows Forms DataGridView: the grid shows its
// DataSource (a DataTable) with a column per table column under the column's caption, and its
// view tells the focused row and hands back the data row behind it.
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid
{
    public class GridControl : DataGridView
    {
        public GridControl()
        {
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            MultiSelect = false;
        }

        public BaseView MainView { get; set; }
        public List<BaseView> ViewCollection { get; } = new List<BaseView>();
        public object MenuManager { get; set; }

        protected override void OnDataBindingComplete(DataGridViewBindingCompleteEventArgs e)
        {
            base.OnDataBindingComplete(e);
            DataTable table = DataSource as DataTable;
            Views.Grid.GridView view = MainView as Views.Grid.GridView;
            foreach (DataGridViewColumn column in Columns)
            {
                column.HeaderText = table?.Columns[column.DataPropertyName]?.Caption ?? column.HeaderText;
                if (view != null && !view.OptionsCustomization.AllowSort)
                    column.SortMode = DataGridViewColumnSortMode.NotSortable;
            }
        }
    }
}

namespace DevExpress.XtraGrid.Views.Base
{
    public class BaseView : Component, ISupportInitialize
    {
        public GridControl GridControl { get; set; }
        public string Name { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }
    }
}

namespace DevExpress.XtraGrid.Views.Grid
{
    public enum DrawFocusRectStyle { None, CellFocus, RowFocus, RowFullFocus }

    public class OptionsBehavior
    {
        private readonly GridView view;

        public OptionsBehavior(GridView view)
        {
            this.view = view;
        }

        /// <summary>
        /// Forwards to GridControl, as ShowIndicator does, so the view must have its grid set
        /// before either is used; a DevExpress view keeps these options itself.
        /// </summary>
        public bool ReadOnly
        {
            get { return view.GridControl.ReadOnly; }
            set { view.GridControl.ReadOnly = value; }
        }
    }

    /// <summary>
    /// Only AllowSort is read, when binding completes; the other options, as well as OptionsMenu,
    /// OptionsSelection and ShowGroupPanel, change nothing in this stub, unlike DevExpress.
    /// </summary>
    public class OptionsCustomization
    {
        public bool AllowColumnMoving { get; set; } = true;
        public bool AllowFilter { get; set; } = true;
        public bool AllowSort { get; set; } = true;
    }

    public class OptionsMenu
    {
        public bool EnableColumnMenu { get; set; } = true;
    }

    public class OptionsSelection
    {
        public bool EnableAppearanceFocusedCell { get; set; } = true;
    }

    public class OptionsView
    {
        private readonly GridView view;

        public OptionsView(GridView view)
        {
            this.view = view;
        }

        public bool ShowGroupPanel { get; set; } = true;

        public bool ShowIndicator
        {
            get { return view.GridControl.RowHeadersVisible; }
            set { view.GridControl.RowHeadersVisible = value; }
        }
    }

    public class GridView : BaseView
    {
        public GridView()
        {
            OptionsBehavior = new OptionsBehavior(this);
            OptionsView = new OptionsView(this);
        }

        public OptionsBehavior OptionsBehavior { get; }
        public OptionsCustomization OptionsCustomization { get; } = new OptionsCustomization();
        public OptionsMenu OptionsMenu { get; } = new OptionsMenu();
        public OptionsSelection OptionsSelection { get; } = new OptionsSelection();
        public OptionsView OptionsView { get; }
        public DrawFocusRectStyle FocusRectStyle { get; set; }

        /// <summary>
        /// The focused row's index, or -1 when no row is focused.
        /// </summary>
        public int FocusedRowHandle => GridControl.CurrentRow?.Index ?? -1;

        /// <summary>
        /// A handle of -1 makes Rows throw here, while DevExpress GetDataRow gives null for a
        /// handle with no data row.
        /// </summary>
        public DataRow GetDataRow(int rowHandle)
        {
            return (GridControl.Rows[rowHandle].DataBoundItem as DataRowView)?.Row;
        }
    }
}
