/*
 * Shows up to 17 label and check box pairs that present the bits of a short status value as flags.
 * InitializeControl fills the pairs from LookupTable.AcrControlFlags in DisplayOrder, writing each
 * flag's name into a label and its ID into the matching check box's Tag. Assigning Status then
 * ticks every check box whose Tag shares a bit with the value, so InitializeControl has to run
 * first. The getter returns the last assigned value, and ticking boxes does not change it.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.LookupTables;

namespace TelmeVan.AccessUI.Controls
{
	public class AcrConfigFlagsControl : System.Windows.Forms.UserControl
	{
        /// <summary>
        /// Last value given to Status, which the getter returns unchanged.
        /// </summary>
        private short _Status;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.CheckBox _CheckBox16;
        private System.Windows.Forms.CheckBox _CheckBox15;
        private System.Windows.Forms.CheckBox _CheckBox14;
        private System.Windows.Forms.CheckBox _CheckBox13;
        private System.Windows.Forms.CheckBox _CheckBox12;
        private System.Windows.Forms.CheckBox _CheckBox11;
        private System.Windows.Forms.CheckBox _CheckBox10;
        private System.Windows.Forms.CheckBox _CheckBox9;
        private System.Windows.Forms.CheckBox _CheckBox8;
        private System.Windows.Forms.CheckBox _CheckBox7;
        private System.Windows.Forms.CheckBox _CheckBox6;
        private System.Windows.Forms.CheckBox _CheckBox5;
        private System.Windows.Forms.CheckBox _CheckBox4;
        private System.Windows.Forms.CheckBox _CheckBox3;
        private System.Windows.Forms.CheckBox _CheckBox2;
        private System.Windows.Forms.CheckBox _CheckBox1;
        private System.Windows.Forms.Label _Label1;
        private System.Windows.Forms.Label _Label2;
        private System.Windows.Forms.Label _Label3;
        private System.Windows.Forms.Label _Label4;
        private System.Windows.Forms.Label _Label5;
        private System.Windows.Forms.Label _Label6;
        private System.Windows.Forms.Label _Label7;
        private System.Windows.Forms.Label _Label8;
        private System.Windows.Forms.Label _Label9;
        private System.Windows.Forms.Label _Label10;
        private System.Windows.Forms.Label _Label11;
        private System.Windows.Forms.Label _Label12;
        private System.Windows.Forms.Label _Label13;
        private System.Windows.Forms.Label _Label14;
        private System.Windows.Forms.Label _Label15;
        private System.Windows.Forms.Label _Label16;
        private System.Windows.Forms.Label _Label17;
        private System.Windows.Forms.CheckBox _CheckBox17;

        public short Status
        {
            get
            {
                return _Status;
            }
            set
            {
                _Status = value;

                // Only direct children are visited; InitializeComponent adds every check box
                // straight to this control, so all 17 are reached.
                foreach (Control item in Controls)
                {
                    if (item is CheckBox)
                    {
                        var cb = (CheckBox)item;
                        // Tag holds the flag ID set by InitializeControl; an untagged box converts
                        // to 0 and always ends unchecked.
                        int cbTag = Convert.ToInt32(cb.Tag);
                        // The short is widened to int before masking. With Status 5 (binary 101),
                        // a box tagged 4 gives 4 & 5 = 4 and is checked, while one tagged 2 gives
                        // 0 and is cleared. A negative Status is sign-extended, so -1 checks every
                        // tagged box.
                        cb.Checked = ((cbTag & _Status) > 0);
                    }
                }
            }
        }

		#region Controls Constructor, Destructor and InitializeComponent

		public AcrConfigFlagsControl() : base()
		{
			//This call is required by the Windows.Forms Designer.
			 InitializeComponent();
        }

        public void InitializeControl()
        {
            // Index i of both arrays is the same row, pairing _LabelN with _CheckBoxN.
            var labels = new Label[] { _Label1, _Label2, _Label3, _Label4, _Label5, _Label6, _Label7, _Label8,
                _Label9, _Label10, _Label11, _Label12, _Label13, _Label14, _Label15, _Label16, _Label17 };

            var checkBoxes = new CheckBox[] { _CheckBox1, _CheckBox2, _CheckBox3, _CheckBox4, _CheckBox5, _CheckBox6,
                _CheckBox7, _CheckBox8, _CheckBox9, _CheckBox10, _CheckBox11, _CheckBox12, _CheckBox13, _CheckBox14,
                _CheckBox15, _CheckBox16, _CheckBox17 };

            var flags = (from s in LookupTable.AcrControlFlags
                          orderby s.DisplayOrder
                          select s).ToList();
            
            // The lookup must hold at most 17 flags, or indexing runs past the arrays and throws;
            // with fewer, the remaining pairs keep their resource text and get no Tag.
            for (int i = 0; i < flags.Count; i++)
            {

                labels[i].Text = flags[i].Name;
                checkBoxes[i].Tag = flags[i].ID;

            }
        }

        /// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
		}

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AcrConfigFlagsControl));
            this._CheckBox17 = new System.Windows.Forms.CheckBox();
            this._CheckBox16 = new System.Windows.Forms.CheckBox();
            this._CheckBox15 = new System.Windows.Forms.CheckBox();
            this._CheckBox14 = new System.Windows.Forms.CheckBox();
            this._CheckBox13 = new System.Windows.Forms.CheckBox();
            this._CheckBox12 = new System.Windows.Forms.CheckBox();
            this._CheckBox11 = new System.Windows.Forms.CheckBox();
            this._CheckBox10 = new System.Windows.Forms.CheckBox();
            this._CheckBox9 = new System.Windows.Forms.CheckBox();
            this._CheckBox8 = new System.Windows.Forms.CheckBox();
            this._CheckBox7 = new System.Windows.Forms.CheckBox();
            this._CheckBox6 = new System.Windows.Forms.CheckBox();
            this._CheckBox5 = new System.Windows.Forms.CheckBox();
            this._CheckBox4 = new System.Windows.Forms.CheckBox();
            this._CheckBox3 = new System.Windows.Forms.CheckBox();
            this._CheckBox2 = new System.Windows.Forms.CheckBox();
            this._CheckBox1 = new System.Windows.Forms.CheckBox();
            this._Label1 = new System.Windows.Forms.Label();
            this._Label2 = new System.Windows.Forms.Label();
            this._Label3 = new System.Windows.Forms.Label();
            this._Label4 = new System.Windows.Forms.Label();
            this._Label5 = new System.Windows.Forms.Label();
            this._Label6 = new System.Windows.Forms.Label();
            this._Label7 = new System.Windows.Forms.Label();
            this._Label8 = new System.Windows.Forms.Label();
            this._Label9 = new System.Windows.Forms.Label();
            this._Label10 = new System.Windows.Forms.Label();
            this._Label11 = new System.Windows.Forms.Label();
            this._Label12 = new System.Windows.Forms.Label();
            this._Label13 = new System.Windows.Forms.Label();
            this._Label14 = new System.Windows.Forms.Label();
            this._Label15 = new System.Windows.Forms.Label();
            this._Label16 = new System.Windows.Forms.Label();
            this._Label17 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // _CheckBox17
            // 
            resources.ApplyResources(this._CheckBox17, "_CheckBox17");
            this._CheckBox17.Name = "_CheckBox17";
            // 
            // _CheckBox16
            // 
            resources.ApplyResources(this._CheckBox16, "_CheckBox16");
            this._CheckBox16.Name = "_CheckBox16";
            // 
            // _CheckBox15
            // 
            resources.ApplyResources(this._CheckBox15, "_CheckBox15");
            this._CheckBox15.Name = "_CheckBox15";
            // 
            // _CheckBox14
            // 
            resources.ApplyResources(this._CheckBox14, "_CheckBox14");
            this._CheckBox14.Name = "_CheckBox14";
            // 
            // _CheckBox13
            // 
            resources.ApplyResources(this._CheckBox13, "_CheckBox13");
            this._CheckBox13.Name = "_CheckBox13";
            // 
            // _CheckBox12
            // 
            resources.ApplyResources(this._CheckBox12, "_CheckBox12");
            this._CheckBox12.Name = "_CheckBox12";
            // 
            // _CheckBox11
            // 
            resources.ApplyResources(this._CheckBox11, "_CheckBox11");
            this._CheckBox11.Name = "_CheckBox11";
            // 
            // _CheckBox10
            // 
            resources.ApplyResources(this._CheckBox10, "_CheckBox10");
            this._CheckBox10.Name = "_CheckBox10";
            // 
            // _CheckBox9
            // 
            resources.ApplyResources(this._CheckBox9, "_CheckBox9");
            this._CheckBox9.Name = "_CheckBox9";
            // 
            // _CheckBox8
            // 
            resources.ApplyResources(this._CheckBox8, "_CheckBox8");
            this._CheckBox8.Name = "_CheckBox8";
            // 
            // _CheckBox7
            // 
            resources.ApplyResources(this._CheckBox7, "_CheckBox7");
            this._CheckBox7.Name = "_CheckBox7";
            // 
            // _CheckBox6
            // 
            resources.ApplyResources(this._CheckBox6, "_CheckBox6");
            this._CheckBox6.Name = "_CheckBox6";
            // 
            // _CheckBox5
            // 
            resources.ApplyResources(this._CheckBox5, "_CheckBox5");
            this._CheckBox5.Name = "_CheckBox5";
            // 
            // _CheckBox4
            // 
            resources.ApplyResources(this._CheckBox4, "_CheckBox4");
            this._CheckBox4.Name = "_CheckBox4";
            // 
            // _CheckBox3
            // 
            resources.ApplyResources(this._CheckBox3, "_CheckBox3");
            this._CheckBox3.Name = "_CheckBox3";
            // 
            // _CheckBox2
            // 
            resources.ApplyResources(this._CheckBox2, "_CheckBox2");
            this._CheckBox2.Name = "_CheckBox2";
            // 
            // _CheckBox1
            // 
            resources.ApplyResources(this._CheckBox1, "_CheckBox1");
            this._CheckBox1.Name = "_CheckBox1";
            // 
            // _Label1
            // 
            resources.ApplyResources(this._Label1, "_Label1");
            this._Label1.Name = "_Label1";
            // 
            // _Label2
            // 
            resources.ApplyResources(this._Label2, "_Label2");
            this._Label2.Name = "_Label2";
            // 
            // _Label3
            // 
            resources.ApplyResources(this._Label3, "_Label3");
            this._Label3.Name = "_Label3";
            // 
            // _Label4
            // 
            resources.ApplyResources(this._Label4, "_Label4");
            this._Label4.Name = "_Label4";
            // 
            // _Label5
            // 
            resources.ApplyResources(this._Label5, "_Label5");
            this._Label5.Name = "_Label5";
            // 
            // _Label6
            // 
            resources.ApplyResources(this._Label6, "_Label6");
            this._Label6.Name = "_Label6";
            // 
            // _Label7
            // 
            resources.ApplyResources(this._Label7, "_Label7");
            this._Label7.Name = "_Label7";
            // 
            // _Label8
            // 
            resources.ApplyResources(this._Label8, "_Label8");
            this._Label8.Name = "_Label8";
            // 
            // _Label9
            // 
            resources.ApplyResources(this._Label9, "_Label9");
            this._Label9.Name = "_Label9";
            // 
            // _Label10
            // 
            resources.ApplyResources(this._Label10, "_Label10");
            this._Label10.Name = "_Label10";
            // 
            // _Label11
            // 
            resources.ApplyResources(this._Label11, "_Label11");
            this._Label11.Name = "_Label11";
            // 
            // _Label12
            // 
            resources.ApplyResources(this._Label12, "_Label12");
            this._Label12.Name = "_Label12";
            // 
            // _Label13
            // 
            resources.ApplyResources(this._Label13, "_Label13");
            this._Label13.Name = "_Label13";
            // 
            // _Label14
            // 
            resources.ApplyResources(this._Label14, "_Label14");
            this._Label14.Name = "_Label14";
            // 
            // _Label15
            // 
            resources.ApplyResources(this._Label15, "_Label15");
            this._Label15.Name = "_Label15";
            // 
            // _Label16
            // 
            resources.ApplyResources(this._Label16, "_Label16");
            this._Label16.Name = "_Label16";
            // 
            // _Label17
            // 
            resources.ApplyResources(this._Label17, "_Label17");
            this._Label17.Name = "_Label17";
            // 
            // AcrConfigFlagsControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._Label17);
            this.Controls.Add(this._CheckBox17);
            this.Controls.Add(this._Label16);
            this.Controls.Add(this._Label15);
            this.Controls.Add(this._Label14);
            this.Controls.Add(this._Label13);
            this.Controls.Add(this._Label12);
            this.Controls.Add(this._Label11);
            this.Controls.Add(this._Label10);
            this.Controls.Add(this._Label9);
            this.Controls.Add(this._Label8);
            this.Controls.Add(this._Label7);
            this.Controls.Add(this._Label6);
            this.Controls.Add(this._Label5);
            this.Controls.Add(this._Label4);
            this.Controls.Add(this._Label3);
            this.Controls.Add(this._Label2);
            this.Controls.Add(this._Label1);
            this.Controls.Add(this._CheckBox16);
            this.Controls.Add(this._CheckBox15);
            this.Controls.Add(this._CheckBox14);
            this.Controls.Add(this._CheckBox13);
            this.Controls.Add(this._CheckBox12);
            this.Controls.Add(this._CheckBox11);
            this.Controls.Add(this._CheckBox10);
            this.Controls.Add(this._CheckBox9);
            this.Controls.Add(this._CheckBox8);
            this.Controls.Add(this._CheckBox7);
            this.Controls.Add(this._CheckBox6);
            this.Controls.Add(this._CheckBox5);
            this.Controls.Add(this._CheckBox4);
            this.Controls.Add(this._CheckBox3);
            this.Controls.Add(this._CheckBox2);
            this.Controls.Add(this._CheckBox1);
            this.Name = "AcrConfigFlagsControl";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
