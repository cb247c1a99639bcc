/*
 * Shows a bit-flag status as a set of labelled check boxes. InitializeControl copies rows of the
 * access point status lookup table into the labels' text and the check boxes' tags, and should run
 * before Status is set, because the Status setter reads each box's tag to decide its tick.
 * InitializeComponent builds the child controls and applies their layout and text from resources.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using TelmeVan.LookupTables;

namespace TelmeVan.AccessUI.Controls
{
    /// <summary>
    /// Control that displays access point status.
    /// </summary>
    public class AccessPointStatusControl : UserControl
    {
        public AccessPointStatusControl()
        {
            InitializeComponent();
        }
		
		#region Control Methods and Properties

		/// <summary>
		/// Status code(s) being displayed in this control
		/// </summary>
		public short Status
		{
			get
			{
                return _Status;
			}
			set
			{
                _Status = value;
                // Labels are skipped; only check boxes are updated.
                foreach(Control ctl in this.Controls)
                {
                    CheckBox cb = ctl as CheckBox;
                    if (cb != null)
                    {
                        // An unset tag converts to 0, so that box always ends up unchecked.
                        // Example: a status of 5 with tags 1, 2 and 4 checks the boxes tagged 1
                        // and 4.
                        int iTag = Convert.ToInt32(cb.Tag);
                        cb.Checked = ((iTag & _Status) > 0);
                    }
                }
			}
		}

        public void InitializeControl()
        {
            // Labels and check boxes are paired by array position, so row i feeds both label i and
            // check box i.
            Label[] lbls = {_Label1, _Label2, _Label3, _Label4, _Label5, _Label6, _Label7, _Label8};
            CheckBox[] chbxs = {_CheckBox1, _CheckBox2, _CheckBox3, _CheckBox4, _CheckBox5, _CheckBox6, _CheckBox7, _CheckBox8};

            List<IDDescriptionLookupTable> lstr = LookupTable.AccessPointStatus.ToList();

            // With fewer than eight rows, the remaining boxes keep their resource text and get no
            // tag.
            for (int i = 0; i < lstr.Count; i++)
            {
                lbls[i].Text = lstr[i].Description;
                chbxs[i].Tag = lstr[i].ID;
            }
        }
    	#endregion

        /// <summary>
        /// Holds the last value given to Status.
        /// </summary>
        private short _Status;

        //Control overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
                if (components != null)
				{
                    components.Dispose();
				}
			}
            base.Dispose(disposing);
		}


		//Required by the Windows Form Designer
        private System.ComponentModel.IContainer components;

		private System.Windows.Forms.Label _Label7;
		private System.Windows.Forms.Label _Label6;
		private System.Windows.Forms.Label _Label5;
		private System.Windows.Forms.Label _Label4;
		private System.Windows.Forms.Label _Label3;
		private System.Windows.Forms.Label _Label2;
		private System.Windows.Forms.Label _Label1;
		private System.Windows.Forms.CheckBox _CheckBox8;
		private System.Windows.Forms.CheckBox _CheckBox7;
		private System.Windows.Forms.CheckBox _CheckBox6;
		private System.Windows.Forms.CheckBox _CheckBox5;
		private System.Windows.Forms.CheckBox _CheckBox4;
		private System.Windows.Forms.CheckBox _CheckBox3;
		private System.Windows.Forms.CheckBox _CheckBox2;
		private System.Windows.Forms.CheckBox _CheckBox1;
        private System.Windows.Forms.Label _Label8;

        /// <summary>
        /// _CheckBox1 starts checked until Status is first assigned.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AccessPointStatusControl));
            this._Label7 = new System.Windows.Forms.Label();
            this._Label6 = new System.Windows.Forms.Label();
            this._Label5 = new System.Windows.Forms.Label();
            this._Label4 = new System.Windows.Forms.Label();
            this._Label3 = new System.Windows.Forms.Label();
            this._Label2 = new System.Windows.Forms.Label();
            this._Label1 = new System.Windows.Forms.Label();
            this._CheckBox8 = new System.Windows.Forms.CheckBox();
            this._CheckBox7 = new System.Windows.Forms.CheckBox();
            this._CheckBox6 = new System.Windows.Forms.CheckBox();
            this._CheckBox5 = new System.Windows.Forms.CheckBox();
            this._CheckBox4 = new System.Windows.Forms.CheckBox();
            this._CheckBox3 = new System.Windows.Forms.CheckBox();
            this._CheckBox2 = new System.Windows.Forms.CheckBox();
            this._CheckBox1 = new System.Windows.Forms.CheckBox();
            this._Label8 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // _Label7
            // 
            resources.ApplyResources(this._Label7, "_Label7");
            this._Label7.Name = "_Label7";
            // 
            // _Label6
            // 
            resources.ApplyResources(this._Label6, "_Label6");
            this._Label6.Name = "_Label6";
            // 
            // _Label5
            // 
            resources.ApplyResources(this._Label5, "_Label5");
            this._Label5.Name = "_Label5";
            // 
            // _Label4
            // 
            resources.ApplyResources(this._Label4, "_Label4");
            this._Label4.Name = "_Label4";
            // 
            // _Label3
            // 
            resources.ApplyResources(this._Label3, "_Label3");
            this._Label3.Name = "_Label3";
            // 
            // _Label2
            // 
            resources.ApplyResources(this._Label2, "_Label2");
            this._Label2.Name = "_Label2";
            // 
            // _Label1
            // 
            resources.ApplyResources(this._Label1, "_Label1");
            this._Label1.Name = "_Label1";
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
            this._CheckBox1.Checked = true;
            this._CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked;
            this._CheckBox1.ForeColor = System.Drawing.Color.Black;
            this._CheckBox1.Name = "_CheckBox1";
            // 
            // _Label8
            // 
            resources.ApplyResources(this._Label8, "_Label8");
            this._Label8.Name = "_Label8";
            // 
            // AccessPointStatusControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this._Label7);
            this.Controls.Add(this._Label6);
            this.Controls.Add(this._Label5);
            this.Controls.Add(this._Label4);
            this.Controls.Add(this._Label3);
            this.Controls.Add(this._Label2);
            this.Controls.Add(this._Label1);
            this.Controls.Add(this._CheckBox8);
            this.Controls.Add(this._CheckBox7);
            this.Controls.Add(this._CheckBox6);
            this.Controls.Add(this._CheckBox5);
            this.Controls.Add(this._CheckBox4);
            this.Controls.Add(this._CheckBox3);
            this.Controls.Add(this._CheckBox2);
            this.Controls.Add(this._CheckBox1);
            this.Controls.Add(this._Label8);
            this.Name = "AccessPointStatusControl";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

    }
}
