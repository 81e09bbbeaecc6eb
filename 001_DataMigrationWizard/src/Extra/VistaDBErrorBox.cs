/*
 * Shows an exception in a modal dialog. The static Show overloads build the form, and its
 * constructor puts the top exception's message in the main label. The constructor also collects
 * each inner exception's message, one per line, into a read-only text box that is revealed only
 * when that chain is non-empty; a VistaDBException contributes its LevelMessage instead of
 * Message. The toolbar's copy button rebuilds a plain-text transcript from the caption and labels
 * and puts it on the clipboard. Its details button opens an AdvancedInformationForm for the stored
 * exception. The form is disposed as soon as the dialog returns.
 */
using System;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using VistaDB.Diagnostic;

namespace Extra
{
    /// <summary>
    /// VistaDBErrorBox
    /// </summary>
    public class VistaDBErrorBox : Form
    {
        /// <summary>
        /// Divider in ClipBoard
        /// </summary>
        private const string Divider = "------------------------------";

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// VistaDB pictureBox
        /// </summary>
        private PictureBox pictureBoxErrorImage;

        /// <summary>
        /// Additional information label
        /// </summary>
        private Label labelAdditionalInfo;

        /// <summary>
        /// ImagePictureBox
        /// </summary>
        private PictureBox pictureBoxArrow;

        /// <summary>
        /// Label main message
        /// </summary>
        private Label labelMainMessage;

        /// <summary>
        /// Ok Button
        /// </summary>
        private Button buttonOk;

        /// <summary>
        /// txtAdditionalnfo
        /// </summary>
        private TextBox txtAdditionalnfo;

        /// <summary>
        /// Groupbox1
        /// </summary>
        private GroupBox groupBox1;

        /// <summary>
        /// Toolstrip contains the buttons
        /// </summary>
        private ToolStrip toolStrip1;

        /// <summary>
        /// ToolStripButton is used for copying
        /// </summary>
        private ToolStripButton toolStripButtonCopy;

        /// <summary>
        /// ToolStripButton is used for showing additional information
        /// </summary>
        private ToolStripButton toolStripButtonTechnicalDetails;

        /// <summary>
        /// Exception
        /// </summary>
        private Exception ex;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // The designer container is released only on a managed dispose (disposing true), while
            // the base call runs in both cases.
            if (disposing)
                if (components != null)
                {
                    components.Dispose();
                }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(VistaDBErrorBox));
            labelAdditionalInfo = new Label();
            labelMainMessage = new Label();
            buttonOk = new Button();
            txtAdditionalnfo = new TextBox();
            groupBox1 = new GroupBox();
            pictureBoxArrow = new PictureBox();
            pictureBoxErrorImage = new PictureBox();
            toolStrip1 = new ToolStrip();
            toolStripButtonCopy = new ToolStripButton();
            toolStripButtonTechnicalDetails = new ToolStripButton();
            ((System.ComponentModel.ISupportInitialize)pictureBoxArrow).BeginInit();
            ((System.ComponentModel.ISupportInitialize)pictureBoxErrorImage).BeginInit();
            toolStrip1.SuspendLayout();
            SuspendLayout();
            // 
            // labelAdditionalInfo
            // 
            labelAdditionalInfo.AutoSize = true;
            labelAdditionalInfo.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Bold, GraphicsUnit.Point,
                                                ((byte) (204)));
            labelAdditionalInfo.Location = new Point(68, 37);
            labelAdditionalInfo.Name = "labelAdditionalInfo";
            labelAdditionalInfo.Size = new Size(133, 13);
            labelAdditionalInfo.TabIndex = 1;
            labelAdditionalInfo.Text = "Additional information:";
            labelAdditionalInfo.Visible = false;
            // 
            // labelMainMessage
            // 
            labelMainMessage.AutoEllipsis = true;
            labelMainMessage.AutoSize = true;
            labelMainMessage.Location = new Point(68, 16);
            labelMainMessage.Name = "labelMainMessage";
            labelMainMessage.Size = new Size(76, 13);
            labelMainMessage.TabIndex = 3;
            labelMainMessage.Text = "Main Message";
            // 
            // buttonOk
            // 
            buttonOk.Anchor = (AnchorStyles.Bottom | AnchorStyles.Right);
            buttonOk.DialogResult = DialogResult.Cancel;
            buttonOk.Location = new Point(508, 125);
            buttonOk.Name = "buttonOk";
            buttonOk.Size = new Size(75, 23);
            buttonOk.TabIndex = 4;
            buttonOk.Text = "OK";
            buttonOk.UseVisualStyleBackColor = true;
            buttonOk.Click += buttonOk_Click;
            // 
            // txtAdditionalnfo
            // 
            txtAdditionalnfo.Anchor = ((((AnchorStyles.Top | AnchorStyles.Bottom)
                                         | AnchorStyles.Left)
                                        | AnchorStyles.Right));
            txtAdditionalnfo.BackColor = SystemColors.Control;
            txtAdditionalnfo.BorderStyle = BorderStyle.None;
            txtAdditionalnfo.Cursor = Cursors.Arrow;
            txtAdditionalnfo.Location = new Point(93, 53);
            txtAdditionalnfo.Multiline = true;
            txtAdditionalnfo.Name = "txtAdditionalnfo";
            txtAdditionalnfo.ReadOnly = true;
            txtAdditionalnfo.Size = new Size(490, 60);
            txtAdditionalnfo.TabIndex = 5;
            txtAdditionalnfo.TabStop = false;
            txtAdditionalnfo.Text = "Additional Information";
            txtAdditionalnfo.Visible = false;
            // 
            // groupBox1
            // 
            groupBox1.Anchor = ((AnchorStyles.Bottom | AnchorStyles.Left)
                                | AnchorStyles.Right);
            groupBox1.BackColor = SystemColors.WindowText;
            groupBox1.Location = new Point(0, 114);
            groupBox1.Name = "groupBox1";
            groupBox1.Size = new Size(595, 1);
            groupBox1.TabIndex = 6;
            groupBox1.TabStop = false;
            // 
            // pictureBoxArrow
            // 
            pictureBoxArrow.Image = ((Image) (resources.GetObject("pictureBoxArrow.Image")));
            pictureBoxArrow.Location = new Point(71, 53);
            pictureBoxArrow.Name = "pictureBoxArrow";
            pictureBoxArrow.Size = new Size(16, 16);
            pictureBoxArrow.TabIndex = 2;
            pictureBoxArrow.TabStop = false;
            pictureBoxArrow.Visible = false;
            // 
            // pictureBoxErrorImage
            // 
            pictureBoxErrorImage.BackColor = SystemColors.Control;
            pictureBoxErrorImage.Image = ((Image) (resources.GetObject("pictureBoxErrorImage.Image")));
            pictureBoxErrorImage.Location = new Point(21, 12);
            pictureBoxErrorImage.Name = "pictureBoxErrorImage";
            pictureBoxErrorImage.Size = new Size(41, 38);
            pictureBoxErrorImage.TabIndex = 0;
            pictureBoxErrorImage.TabStop = false;
            // 
            // toolStrip1
            // 
            toolStrip1.Anchor = (AnchorStyles.Bottom | AnchorStyles.Left);
            toolStrip1.Dock = DockStyle.None;
            toolStrip1.GripStyle = ToolStripGripStyle.Hidden;
            toolStrip1.Items.AddRange(new ToolStripItem[] {toolStripButtonCopy, toolStripButtonTechnicalDetails});
            toolStrip1.Location = new Point(21, 125);
            toolStrip1.Name = "toolStrip1";
            toolStrip1.RenderMode = ToolStripRenderMode.System;
            toolStrip1.Size = new Size(49, 25);
            toolStrip1.TabIndex = 9;
            toolStrip1.Text = "toolStrip1";
            // 
            // toolStripButtonCopy
            // 
            toolStripButtonCopy.DisplayStyle = ToolStripItemDisplayStyle.Image;
            toolStripButtonCopy.Image = ((Image) (resources.GetObject("toolStripButtonCopy.Image")));
            toolStripButtonCopy.ImageTransparentColor = Color.Magenta;
            toolStripButtonCopy.Name = "toolStripButtonCopy";
            toolStripButtonCopy.Size = new Size(23, 22);
            toolStripButtonCopy.Text = "Copy message text";
            toolStripButtonCopy.Click += toolStripButtonCopy_Click;
            // 
            // toolStripButtonTechnicalDetails
            // 
            toolStripButtonTechnicalDetails.DisplayStyle = ToolStripItemDisplayStyle.Image;
            toolStripButtonTechnicalDetails.Image = ((Image) (resources.GetObject("toolStripButtonTechnicalDetails.Image")));
            toolStripButtonTechnicalDetails.ImageTransparentColor = Color.Magenta;
            toolStripButtonTechnicalDetails.Name = "toolStripButtonTechnicalDetails";
            toolStripButtonTechnicalDetails.Size = new Size(23, 22);
            toolStripButtonTechnicalDetails.Text = "Show more information";
            toolStripButtonTechnicalDetails.Click += toolStripButtonTechnicalDetails_Click;
            // 
            // VistaDBErrorBox
            // 
            AcceptButton = buttonOk;
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            AutoSize = true;
            CancelButton = buttonOk;
            ClientSize = new Size(595, 160);
            Controls.Add(toolStrip1);
            Controls.Add(groupBox1);
            Controls.Add(txtAdditionalnfo);
            Controls.Add(buttonOk);
            Controls.Add(labelMainMessage);
            Controls.Add(pictureBoxArrow);
            Controls.Add(labelAdditionalInfo);
            Controls.Add(pictureBoxErrorImage);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "VistaDBErrorBox";
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            Text = "VistaDBErrorBox";
            ((System.ComponentModel.ISupportInitialize)pictureBoxArrow).EndInit();
            ((System.ComponentModel.ISupportInitialize)pictureBoxErrorImage).EndInit();
            toolStrip1.ResumeLayout(false);
            toolStrip1.PerformLayout();
            ResumeLayout(false);
            PerformLayout();
        }

        #endregion

        #region member functions

        /// <summary>
        /// Init system help information
        /// </summary>
        /// <param name="ex">Exception</param>
        /// <param name="captionText">Caption text</param>
        private VistaDBErrorBox(Exception ex, string captionText)
        {
            // The controls must exist before the caption and label texts below are assigned.
            InitializeComponent();
            // A null or empty caption falls back to a fixed title, so the caption is never empty
            // after this line.
            Text = string.IsNullOrEmpty(captionText) ? "VistaDB ErrorBox" : captionText;
            this.ex = ex;
            // The cast yields null for any other exception type, which then shows its plain
            // Message; ex itself must not be null, since its Message is read directly.
            var vistaException = this.ex as VistaDBException;
            labelMainMessage.Text = vistaException == null ? ex.Message : vistaException.LevelMessage;
            var text = new StringBuilder();
            // The walk starts at the top exception but appends only what lies below it, because
            // the top message is already in the main label. Example: A wrapping B wrapping C gives
            // "B", newline, "C", newline.
            var innerException = ex;

            while (innerException.InnerException != null)
            {
                innerException = innerException.InnerException;
                vistaException = innerException as VistaDBException;
                text.Append(vistaException == null ? innerException.Message : vistaException.LevelMessage);
                text.Append(Environment.NewLine);
            }

            var moreInfo = text.ToString();
            // With no inner exceptions the builder stays empty, and the additional-info controls
            // keep the hidden state the designer gave them.
            if (string.IsNullOrEmpty(moreInfo))
            {
                return;
            }

            ShowAdditionalInfoControls();
            txtAdditionalnfo.Text = moreInfo;
        }

        /// <summary>
        /// Resize labels
        /// </summary>
        private void ShowAdditionalInfoControls()
        {
            // The main label auto-sizes, so its height depends on the message; the extra-info
            // label goes 11 pixels below it, and the arrow and text box sit right under that
            // label.
            labelAdditionalInfo.Top = labelMainMessage.Bottom + 11;
            pictureBoxArrow.Top = labelAdditionalInfo.Bottom;
            txtAdditionalnfo.Top = labelAdditionalInfo.Bottom;
            labelAdditionalInfo.Visible = true;
            pictureBoxArrow.Visible = true;
            txtAdditionalnfo.Visible = true;
        }

        /// <summary>
        /// Main start point
        /// </summary>
        /// <param name="innerException">Exception</param>
        /// <param name="owner">Owner window</param>
        /// <param name="captionText">Caption text</param>
        public static void Show(Exception innerException, IWin32Window owner, string captionText)
        {
            // The using block disposes the form after ShowDialog returns, since a form shown
            // modally is only hidden when it closes.
            using (var mBox = new VistaDBErrorBox(innerException, captionText))
            {
                // With no owner the parameterless ShowDialog is used; otherwise the dialog is tied
                // to the given window.
                if (owner == null)
                {
                    mBox.ShowDialog();
                }
                else
                {
                    mBox.ShowDialog(owner);
                }
            }
        }

        /// <summary>
        /// Main start point
        /// </summary>
        /// <param name="captionText">Caption text</param>
        /// <param name="innerException">Exception</param>
        public static void Show(Exception innerException, string captionText)
        {
            // Same as the full overload with no owner window.
            Show(innerException, null, captionText);
        }

        /// <summary>
        /// Main start point
        /// </summary>
        /// <param name="innerException">Exception</param>
        public static void Show(Exception innerException)
        {
            // No owner and no caption, so the constructor's default title is shown.
            Show(innerException, null, null);
        }

        #endregion

        #region eventHandler

        /// <summary>
        /// Hide this dialog
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArg</param>
        private void buttonOk_Click(object sender, EventArgs e)
        {
            // The designer sets this button's DialogResult to Cancel, and the click overrides it
            // with OK; setting DialogResult closes the modal form. The static Show methods ignore
            // the result.
            DialogResult = DialogResult.OK;
        }

        /// <summary>
        /// Open the exception details dialog
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArg</param>
        private void buttonTechnicalDetails_Click(object sender, EventArgs e)
        {
            // Opens a nested modal window for the stored exception and disposes it once that
            // window closes.
            using (var advancedForm = new AdvancedInformationForm(ex))
            {
                advancedForm.ShowDialog();
            }
        }

        /// <summary>
        /// Copy this window into ClipBoard
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArg</param>
        private void buttonCopy_Click(object sender, EventArgs e)
        {
            // Copies the same transcript as the toolbar copy button.
            CopyTextToBuffer(GenerateTextToClipBoard());
        }

        /// <summary>
        /// Generate this window's information into a text that will be copied into ClipBoard
        /// </summary>
        /// <returns>Text</returns>
        private string GenerateTextToClipBoard()
        {
            // Transcript layout: an optional title block, the main message, an optional
            // additional-info block, then a footer naming the dialog's only button, each section
            // separated by the divider line.
            var text = new StringBuilder();
            // The constructor always sets a caption, so in practice the title block is written.
            if (!string.IsNullOrEmpty(Text))
            {
                text.Append("TITLE: ");
                text.Append(Text);
                text.Append(Environment.NewLine);
                text.Append(Divider);
                text.Append(Environment.NewLine);
                text.Append(Environment.NewLine);
            }

            text.Append(labelMainMessage.Text);
            text.Append(Environment.NewLine);
            text.Append(Environment.NewLine);

            // The label's visibility records whether the constructor found inner-exception
            // messages, so the additional-info block is copied only when it is shown on screen.
            if (labelAdditionalInfo.Visible)
            {
                text.Append(Divider);
                text.Append(Environment.NewLine);
                // The section heading is the label's text in upper case, for example "ADDITIONAL
                // INFORMATION:".
                text.Append(labelAdditionalInfo.Text.ToUpper());
                text.Append(Environment.NewLine);
                text.Append(Environment.NewLine);
                text.Append(txtAdditionalnfo.Text);
                text.Append(Environment.NewLine);
                text.Append(Environment.NewLine);
            }

            text.Append(Divider);
            text.Append(Environment.NewLine);
            text.Append("BUTTONS:");
            text.Append(Environment.NewLine);
            text.Append(Environment.NewLine);
            text.Append("OK");
            text.Append(Environment.NewLine);
            // The transcript ends on the divider, with no trailing newline.
            text.Append(Divider);

            return text.ToString();
        }


        /// <summary>
        /// Copy text to ClipBoard
        /// </summary>
        /// <param name="text">Text</param>
        internal static void CopyTextToBuffer(string text)
        {
            try
            {
                // Clipboard.SetText throws on null or empty text and when the clipboard cannot be
                // opened; every such failure is swallowed, so a failed copy leaves no trace.
                Clipboard.SetText(text, TextDataFormat.UnicodeText);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Open the exception details dialog
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArg</param>
        private void toolStripButtonTechnicalDetails_Click(object sender, EventArgs e)
        {
            // The nested details window is modal to the user, and the using block disposes it when
            // it closes.
            using (var advancedForm = new AdvancedInformationForm(ex))
            {
                advancedForm.ShowDialog();
            }
        }

        /// <summary>
        /// Copy this window into ClipBoard
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="e">EventArg</param>
        private void toolStripButtonCopy_Click(object sender, EventArgs e)
        {
            // Builds the transcript from the current control texts at click time and copies it.
            CopyTextToBuffer(GenerateTextToClipBoard());
        }

        #endregion
    }
}
