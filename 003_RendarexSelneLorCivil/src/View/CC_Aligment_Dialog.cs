/*
 * Windows Forms dialog that gathers options for a construction table on a Civil 3D alignment, then
 * draws that table at a point the user picks. Loading the form runs Init, which builds the
 * controller over the form's controls and a fresh options object. Both button handlers write into
 * that shared options object, so they rely on Init having run. Each drawing pick runs through an
 * editor interaction wrapper that is given the dialog.
 */
using System;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Geometry;
using Autodesk.Civil.DatabaseServices;
using Rendarex.SelneLor.Civil.Control;
using Rendarex.SelneLor.Civil.Model;
using Rendarex.SelneLor.Civil.Model.Tables;
using Rendarex.SelneLor.Civil.Resources;
using Rendarex.SelneLor.Control;
using Rendarex.SelneLor.Runtime;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace Rendarex.SelneLor.Civil.View {
    public partial class CC_Aligment_Dialog : Form {
        /// <summary>
        /// Gives the handlers the azimuth choice and the two numeric fields, so they do not read
        /// those controls directly.
        /// </summary>
        private CCAlignment_DialogControler ctrl;
        /// <summary>
        /// Filled in two steps: the alignment on the selection click, and the rest on the insert
        /// click.
        /// </summary>
        public CC_Aligment_Options CurrentOptions;

        public CC_Aligment_Dialog() {
            InitializeComponent();
        }

        // ******************BASIC FUCTIONS******************
        private void Init() {
            Text = UI_CCAlignment_Dialog.Title_CC;

            // Built on Load rather than in the constructor, so ctrl and CurrentOptions stay null
            // until the form loads.
            ctrl = new CCAlignment_DialogControler(new System.Windows.Forms.Control[] {
                tagStep1, tagPreDecimal, tagRuOAz, tagTxtSize,
                btn_selPolyline, btn_InsertarCuadro, btn_Close,
                fieldTextSize, fieldDecimalPoint, listRumboAzi
            });

            CurrentOptions = new CC_Aligment_Options();
        }

        // ******************EVENTS******************
        private void CC_Aligment_Dialog_Load(object sender, EventArgs e) {
            Init();
        }

        private void btn_selAligment_Click(object sender, EventArgs e) {
            EditorUserInteractionWrapper<object, Alignment> wrapper =
                new EditorUserInteractionWrapper<object, Alignment>(
                    this,
                    data => {

                        Picker picker = new Picker(Notices.SelAligment, false);

                        if (picker.Entity(new[] { typeof(Alignment) }, out var entitySelected, ""))
                        {
                            Alignment selectedAlignment = entitySelected as Alignment;

                            return selectedAlignment;
                        }
                        else return null;


                    }
                );

            // A cancelled or failed pick returns null and keeps any alignment chosen earlier.
            CurrentOptions.Axi = wrapper.Run() ?? CurrentOptions.Axi;
        }

        private void btn_InsertarCuadro_Click(object sender, EventArgs e) {
            // The casts cut off any fraction; the designer limits precision to 1–8 and text size
            // to 0–10000, with defaults of 2 and 50.
            CurrentOptions.IsAzimuth = ctrl.IsAzimuth;
            CurrentOptions.NumOfDecimals = (int)ctrl.FieldDecimal.Value;
            CurrentOptions.TextSize = (int)ctrl.FieldCCSize.Value;

            var wrapper = new EditorUserInteractionVoidWrapper<CC_Aligment_Options>(
                this,
                data => {
                    var opts = data[0];
                    Picker picker = new Picker(Notices.SelPt_InsCC, false);

                    if (picker.Point(out var point, ""))
                    {
                        var table = new Table_CC_Aligment(opts);
                        table.Draw(point);
                    }

                    // Regen runs even when no point was picked and nothing was drawn.
                    Application.DocumentManager.MdiActiveDocument.Editor.Regen();
                }
            );
            wrapper.Run(CurrentOptions);
        }
    }
}
