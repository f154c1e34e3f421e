/*
 * Shows one product as a fixed 760 by 120 panel. The picture sits at the left, with the
 * introduction text and a link beneath it to the right. Callers fill it through the three setters,
 * and clicking the link starts whatever the link text holds.
 */
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace GPRSFrm {
    /// <summary>
    /// One product of the promotions panel: its picture, its introduction and a link to open.
    /// </summary>
    public class uc_Productinfo : UserControl {
        private readonly PictureBox pb_picture = new PictureBox();
        private readonly Label lbl_introduce = new Label();
        private readonly LinkLabel lnk_link = new LinkLabel();

        public uc_Productinfo() {
            this.Size = new Size(760, 120);
            this.pb_picture.Location = new Point(10, 10);
            this.pb_picture.Size = new Size(100, 100);
            // Zoom scales the image to fit the 100 by 100 box while keeping its proportions.
            this.pb_picture.SizeMode = PictureBoxSizeMode.Zoom;
            this.lbl_introduce.Location = new Point(120, 10);
            this.lbl_introduce.Size = new Size(620, 70);
            this.lnk_link.Location = new Point(120, 85);
            this.lnk_link.Size = new Size(620, 20);
            this.lnk_link.LinkClicked += new LinkLabelLinkClickedEventHandler(this.lnk_link_LinkClicked);
            this.Controls.Add(this.pb_picture);
            this.Controls.Add(this.lbl_introduce);
            this.Controls.Add(this.lnk_link);
        }

        public void SetIntroduce(string text) {
            lbl_introduce.Text = text;
        }

        public void SetLink(string url) {
            // The shown text is also the target that a click opens, so the argument must be
            // something the shell can start.
            lnk_link.Text = url;
        }

        public void SetPicture(Image image) {
            pb_picture.Image = image;
        }

        private void lnk_link_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
            // Process.Start passes the link's current text to the shell, which opens a URL in the
            // default handler.
            Process.Start(lnk_link.Text);
        }
    }
}
