/*
 * Runs the construction table wizard behind the designer-built form. Load wraps the controls in a
 * controller and starts a fresh CurrentOptions, so it must run before any button handler uses
 * them. The three selection buttons each fill one part of CurrentOptions: the closed polyline, the
 * EST point and the PV point. Insert copies the field values into the same options and stops when
 * the direction check fails. Otherwise it asks for a point, draws the table, optionally tags the
 * vertices and regenerates the view.
 */
using System;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Rendarex.SelneLor.Control;
using Rendarex.SelneLor.Model;
using Rendarex.SelneLor.Model.CC;
using Rendarex.SelneLor.Model.Tables;
using Rendarex.SelneLor.Resources;
using Rendarex.SelneLor.Runtime;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace Rendarex.SelneLor.View {
    /// <summary>
    /// Construction table wizard: pick the closed polyline, its EST and PV vertices, then insert the
    /// table and, if asked, the vertex labels.
    /// </summary>
    public partial class CC_Dialog : Form {
        /// <summary>
        /// Supplied by the caller and used only for the polyline pick.
        /// </summary>
        private readonly SelectionOptions selection;
        private CC_DialogControlor ctrl;
        public CC_Options CurrentOptions;

        public CC_Dialog(SelectionOptions opt) {
            InitializeComponent();
            selection = opt;
        }

        private void CC_Dialog_Load(object sender, EventArgs e) {
            Text = UI_CC_Dialog.Title_CC;

            // The controller's fields read on insert, such as FieldDecimal and EnableLabels, come
            // from this list.
            ctrl = new CC_DialogControlor(
                tagStep1, tagStep2, tagStep3, tagEst, tagTabSize, tagDecimal, tagRumboAzi, tagLabelSize,
                btnSelPol, btnSelEst, btnSelPV, btnInsCC, btnClose,
                fieldEst, fieldCCSize, fieldDecimal, fieldRumAzi, fieldLabelSize, enableLabels);
            fieldRumAzi.SelectedIndex = 0;

            CurrentOptions = new CC_Options();
        }

        private void btnSelPol_Click(object sender, EventArgs e) {
            var wrapper = new EditorUserInteractionWrapper<object, Polyline>(
                this,
                data => selection.SelectParcel(out var obj) ? obj as Polyline : null);
            // A cancelled pick keeps the polyline chosen earlier.
            var pl = wrapper.Run() ?? CurrentOptions.Pl;

            // A polyline whose last vertex repeats the first is closed; any other open one is refused.
            if (pl != null && !pl.Closed) {
                pl.ClosePoly();
                // Closing can fail, so the state is checked again; a cleared choice leaves nothing
                // for later steps to use.
                if (!pl.Closed) {
                    MessageBox.Show(Errors.PlIsOpen);
                    pl = null;
                }
            }
            CurrentOptions.Pl = pl;
        }

        private void btnSelEst_Click(object sender, EventArgs e) {
            CurrentOptions.PtEst = CC_Actions.SelectEST(this, CurrentOptions);
        }

        private void btnSelPV_Click(object sender, EventArgs e) {
            CurrentOptions.PtPV = CC_Actions.SelectPV(this, CurrentOptions);
        }

        private void btnInsCC_Click(object sender, EventArgs e) {
            CurrentOptions.IsAzimuth = ctrl.IsAzimuth;
            CurrentOptions.NumOfDecimals = (int)ctrl.FieldDecimal.Value;
            // Casting drops nothing here, as these fields show no decimals; the label size keeps
            // its two decimals and is read as a double when tagging.
            CurrentOptions.TextSize = (int)ctrl.FieldCCSize.Value;
            CurrentOptions.VertexStartIndex = (int)ctrl.FieldEst.Value;
            CurrentOptions.EnableVertexTagging = ctrl.EnableLabels.Checked;

            // Reports a missing polyline, EST or PV and sets the walking direction.
            if (!CurrentOptions.CalculateDirection())
                return;

            var wrapper = new EditorUserInteractionVoidWrapper<CC_Options>(
                this,
                data => {
                    var opts = data[0];
                    Picker picker = new Picker(Notices.SelPt_InsCC, false);

                    // A cancelled pick skips drawing and tagging, but the view is still
                    // regenerated.
                    if (picker.Point(out var point, "")) {
                        new Table_CC(opts).Draw(point);
                        if (opts.EnableVertexTagging)
                            Drawer.Tag(opts.Pl, opts.PtEstIndex, opts.NextDirection, opts.VertexStartIndex, (double)ctrl.FieldLabelSize.Value);
                    }

                    Application.DocumentManager.MdiActiveDocument.Editor.Regen();
                });
            // Run passes CurrentOptions in as the lambda's first data item.
            wrapper.Run(CurrentOptions);
        }
    }
}
