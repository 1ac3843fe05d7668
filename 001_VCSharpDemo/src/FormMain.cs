/*
 * A Windows Forms window with a Demo button and a message list runs a fixed sequence against a Nox
 * key when the button is clicked. The steps are: find keys, read the first key's UID, open it,
 * write and read back 64 storage bytes, write and read back 8 memory bytes, then close. A single
 * Nox2AppApis instance serves every call, and each step's outcome is appended to the list box.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Nox2DotNet2Lib;

namespace VCSharpDemo
{
	public class FormMain : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button btnDemo;
		private System.Windows.Forms.ListBox listMsg;

		private Nox2AppApis noxApi = new Nox2AppApis();

		private System.ComponentModel.IContainer components = null;

		public FormMain()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		private void btnDemo_Click(object sender, System.EventArgs e)
		{
			// NoxFind fills handle with key handles and foundDev[0] with the count; every later
			// call uses only handle[0].
			int[] handle = new int[8];
			int[] foundDev = new int[1];
			int ret;
			ret = noxApi.NoxFind(-1, handle, foundDev);
			// Throughout this handler a nonzero return means failure and zero means success.
			if (0 != ret) {
				listMsg.Items.Add("Not Found Nox Keys!");
				return;
			}
			listMsg.Items.Add(String.Format("Find {0} Nox Keys!", foundDev[0]));

			sbyte[] uid = new sbyte[32];
			// UID failure returns before the key is opened, so no close is needed here.
			if (0 != noxApi.NoxGetUID(handle[0], uid)) {
				listMsg.Items.Add(String.Format("GetUID fail, error code = {0}", noxApi.NoxGetLastError()));
				return;
			}
			listMsg.Items.Add(String.Format("GetUID  Successfuflly!"));
			string strCode = "<NOX_OPEN_CODE>";
			// The key is opened with the access code before any storage or memory call; each
			// failing step lists the last error code and skips the rest, closing the key once it is open.
			if (0 != noxApi.NoxOpen(handle[0], strCode)) {
				listMsg.Items.Add(String.Format("NoxOpen fail, error code = {0}", noxApi.NoxGetLastError()));
				return;
			}
			listMsg.Items.Add(String.Format("Open Key Successfuflly!"));

			byte[] toWrite = new byte[64];
			// Sets toWrite[i] to i, so toWrite[10] is 10. The int comparison stops at 64 before
			// the byte counter could wrap.
			for (byte i = 0; i < 64; ++i) {
				toWrite[i] = i;
			}
			if (0 != noxApi.NoxWriteStorage(handle[0], 0, toWrite)) {
				listMsg.Items.Add(String.Format("Write storage fail, error code = {0}", noxApi.NoxGetLastError()));
				noxApi.NoxClose(handle[0]);
				return;
			}
			listMsg.Items.Add(String.Format("Write storage Successfuflly!"));

			byte[] toRead = new byte[64];
			// Reads the same offset and length that were written; the bytes are neither compared
			// nor shown.
			if (0 != noxApi.NoxReadStorage(handle[0], 0, toRead)) {
				listMsg.Items.Add(String.Format("Read storage fail, error code = {0}", noxApi.NoxGetLastError()));
				noxApi.NoxClose(handle[0]);
				return;
			}
			listMsg.Items.Add(String.Format("Read storage Successfuflly!")); 

			byte[] memBuf = {1, 2, 3, 4, 5, 6, 7, 8};
            if (0 != noxApi.NoxWriteMem(handle[0], memBuf)) {
				listMsg.Items.Add(String.Format("Write Memory fail, error code = {0}", noxApi.NoxGetLastError()));
				noxApi.NoxClose(handle[0]);
				return;
			}
			listMsg.Items.Add(String.Format("Write Memory Successfuflly!"));


			// Same length as memBuf, so the read mirrors the 8-byte write.
			byte[] memRead = new byte[8];
            if (0 != noxApi.NoxReadMem(handle[0], memRead))
            {
				listMsg.Items.Add(String.Format("Read Memory fail, error code = {0}", noxApi.NoxGetLastError()));
				noxApi.NoxClose(handle[0]);
				return;
			}
			listMsg.Items.Add(String.Format("Read Memory Successfuflly!"));

			// "Closed!" is listed only when every earlier step succeeded.
			noxApi.NoxClose(handle[0]);
			listMsg.Items.Add(String.Format("Closed!"));

		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Designer components are disposed only on explicit disposal; the base class handles
			// the rest.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}


		/// <summary>
		/// Layout stays suspended while both controls are built and added, and the button's Click
		/// event is wired to btnDemo_Click.
		/// </summary>
		private void InitializeComponent()
		{
			this.btnDemo = new System.Windows.Forms.Button();
			this.listMsg = new System.Windows.Forms.ListBox();
			this.SuspendLayout();
			// 
			// btnDemo
			// 
			this.btnDemo.Location = new System.Drawing.Point(166, 210);
			this.btnDemo.Name = "btnDemo";
			this.btnDemo.Size = new System.Drawing.Size(184, 30);
			this.btnDemo.TabIndex = 0;
			this.btnDemo.Text = "Demo";
			this.btnDemo.UseVisualStyleBackColor = true;
			this.btnDemo.Click += new System.EventHandler(this.btnDemo_Click);
			// 
			// listMsg
			// 
			this.listMsg.FormattingEnabled = true;
			this.listMsg.ItemHeight = 12;
			this.listMsg.Location = new System.Drawing.Point(22, 11);
			this.listMsg.Name = "listMsg";
			this.listMsg.Size = new System.Drawing.Size(524, 184);
			this.listMsg.TabIndex = 1;
			// 
			// FormMain
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(565, 262);
			this.Controls.Add(this.listMsg);
			this.Controls.Add(this.btnDemo);
			this.Name = "FormMain";
			this.Text = "NOX2 Demo";
			this.ResumeLayout(false);

		}

	}
}
