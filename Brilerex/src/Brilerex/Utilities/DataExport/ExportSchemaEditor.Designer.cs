namespace Brilerex.Utilities.DataExport
{
    partial class ExportSchemaEditor
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ExportSchemaEditor));
            this.okButton = new System.Windows.Forms.Button();
            this.cancelButton = new System.Windows.Forms.Button();
            this.schemaEditorTabControl = new System.Windows.Forms.TabControl();
            this.fileAndSectionsTabPage = new System.Windows.Forms.TabPage();
            this.newSectionButton = new System.Windows.Forms.Button();
            this.deleteSectionButton = new System.Windows.Forms.Button();
            this.moveSectionDownButton = new System.Windows.Forms.Button();
            this.moveSectionUpButton = new System.Windows.Forms.Button();
            this.sectionPropertyGrid = new System.Windows.Forms.PropertyGrid();
            this.sectionsDataGridView = new System.Windows.Forms.DataGridView();
            this.fieldsTabPage = new System.Windows.Forms.TabPage();
            this.fieldPropertyGrid = new System.Windows.Forms.PropertyGrid();
            this.fieldsDataGridView = new System.Windows.Forms.DataGridView();
            this.dataSetFieldsTreeView = new System.Windows.Forms.TreeView();
            this.sectionComboBox = new System.Windows.Forms.ComboBox();
            this.deleteFieldButton = new System.Windows.Forms.Button();
            this.moveFieldDownButton = new System.Windows.Forms.Button();
            this.moveFieldUpButton = new System.Windows.Forms.Button();
            this.addFieldButton = new System.Windows.Forms.Button();
            this.schemaEditorTabControl.SuspendLayout();
            this.fileAndSectionsTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.sectionsDataGridView)).BeginInit();
            this.fieldsTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.fieldsDataGridView)).BeginInit();
            this.SuspendLayout();
            // 
            // okButton
            // 
            this.okButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.okButton, "okButton");
            this.okButton.Name = "okButton";
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += new System.EventHandler(this.okButton_Click);
            // 
            // cancelButton
            // 
            this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.cancelButton, "cancelButton");
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.UseVisualStyleBackColor = true;
            // 
            // schemaEditorTabControl
            // 
            this.schemaEditorTabControl.Controls.Add(this.fileAndSectionsTabPage);
            this.schemaEditorTabControl.Controls.Add(this.fieldsTabPage);
            resources.ApplyResources(this.schemaEditorTabControl, "schemaEditorTabControl");
            this.schemaEditorTabControl.Multiline = true;
            this.schemaEditorTabControl.Name = "schemaEditorTabControl";
            this.schemaEditorTabControl.SelectedIndex = 0;
            // 
            // fileAndSectionsTabPage
            // 
            this.fileAndSectionsTabPage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.fileAndSectionsTabPage.Controls.Add(this.newSectionButton);
            this.fileAndSectionsTabPage.Controls.Add(this.deleteSectionButton);
            this.fileAndSectionsTabPage.Controls.Add(this.moveSectionDownButton);
            this.fileAndSectionsTabPage.Controls.Add(this.moveSectionUpButton);
            this.fileAndSectionsTabPage.Controls.Add(this.sectionPropertyGrid);
            this.fileAndSectionsTabPage.Controls.Add(this.sectionsDataGridView);
            resources.ApplyResources(this.fileAndSectionsTabPage, "fileAndSectionsTabPage");
            this.fileAndSectionsTabPage.Name = "fileAndSectionsTabPage";
            this.fileAndSectionsTabPage.UseVisualStyleBackColor = true;
            // 
            // newSectionButton
            // 
            this.newSectionButton.Image = global::Brilerex.Utilities.DataExport.Properties.Resources.BuilderDialog_newsection;
            resources.ApplyResources(this.newSectionButton, "newSectionButton");
            this.newSectionButton.Name = "newSectionButton";
            this.newSectionButton.UseVisualStyleBackColor = true;
            this.newSectionButton.Click += new System.EventHandler(this.newSection_Click);
            // 
            // deleteSectionButton
            // 
            this.deleteSectionButton.Image = global::Brilerex.Utilities.DataExport.Properties.Resources.BuilderDialog_delete;
            resources.ApplyResources(this.deleteSectionButton, "deleteSectionButton");
            this.deleteSectionButton.Name = "deleteSectionButton";
            this.deleteSectionButton.UseVisualStyleBackColor = true;
            this.deleteSectionButton.Click += new System.EventHandler(this.deleteSectionButton_Click);
            // 
            // moveSectionDownButton
            // 
            this.moveSectionDownButton.Image = global::Brilerex.Utilities.DataExport.Properties.Resources.BuilderDialog_movedown;
            resources.ApplyResources(this.moveSectionDownButton, "moveSectionDownButton");
            this.moveSectionDownButton.Name = "moveSectionDownButton";
            this.moveSectionDownButton.UseVisualStyleBackColor = true;
            this.moveSectionDownButton.Click += new System.EventHandler(this.moveSectionDownButton_Click);
            // 
            // moveSectionUpButton
            // 
            this.moveSectionUpButton.Image = global::Brilerex.Utilities.DataExport.Properties.Resources.BuilderDialog_moveup;
            resources.ApplyResources(this.moveSectionUpButton, "moveSectionUpButton");
            this.moveSectionUpButton.Name = "moveSectionUpButton";
            this.moveSectionUpButton.UseVisualStyleBackColor = true;
            this.moveSectionUpButton.Click += new System.EventHandler(this.moveSectionUpButton_Click);
            // 
            // sectionPropertyGrid
            // 
            resources.ApplyResources(this.sectionPropertyGrid, "sectionPropertyGrid");
            this.sectionPropertyGrid.Name = "sectionPropertyGrid";
            this.sectionPropertyGrid.PropertyValueChanged += new System.Windows.Forms.PropertyValueChangedEventHandler(this.sectionPropertyGrid_PropertyValueChanged);
            // 
            // sectionsDataGridView
            // 
            this.sectionsDataGridView.AllowUserToAddRows = false;
            this.sectionsDataGridView.AllowUserToDeleteRows = false;
            this.sectionsDataGridView.AllowUserToResizeColumns = false;
            this.sectionsDataGridView.AllowUserToResizeRows = false;
            this.sectionsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.sectionsDataGridView.ColumnHeadersVisible = false;
            resources.ApplyResources(this.sectionsDataGridView, "sectionsDataGridView");
            this.sectionsDataGridView.MultiSelect = false;
            this.sectionsDataGridView.Name = "sectionsDataGridView";
            this.sectionsDataGridView.ReadOnly = true;
            this.sectionsDataGridView.RowHeadersVisible = false;
            this.sectionsDataGridView.VirtualMode = true;
            this.sectionsDataGridView.CellValueNeeded += new System.Windows.Forms.DataGridViewCellValueEventHandler(this.sectionsDataGridView_CellValueNeeded);
            this.sectionsDataGridView.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.sectionsDataGridView_CellFormatting);
            this.sectionsDataGridView.SelectionChanged += new System.EventHandler(this.sectionsDataGridView_SelectionChanged);
            // 
            // fieldsTabPage
            // 
            this.fieldsTabPage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.fieldsTabPage.Controls.Add(this.fieldPropertyGrid);
            this.fieldsTabPage.Controls.Add(this.fieldsDataGridView);
            this.fieldsTabPage.Controls.Add(this.dataSetFieldsTreeView);
            this.fieldsTabPage.Controls.Add(this.sectionComboBox);
            this.fieldsTabPage.Controls.Add(this.deleteFieldButton);
            this.fieldsTabPage.Controls.Add(this.moveFieldDownButton);
            this.fieldsTabPage.Controls.Add(this.moveFieldUpButton);
            this.fieldsTabPage.Controls.Add(this.addFieldButton);
            resources.ApplyResources(this.fieldsTabPage, "fieldsTabPage");
            this.fieldsTabPage.Name = "fieldsTabPage";
            this.fieldsTabPage.UseVisualStyleBackColor = true;
            // 
            // fieldPropertyGrid
            // 
            resources.ApplyResources(this.fieldPropertyGrid, "fieldPropertyGrid");
            this.fieldPropertyGrid.Name = "fieldPropertyGrid";
            // 
            // fieldsDataGridView
            // 
            this.fieldsDataGridView.AllowUserToAddRows = false;
            this.fieldsDataGridView.AllowUserToDeleteRows = false;
            this.fieldsDataGridView.AllowUserToResizeRows = false;
            this.fieldsDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.fieldsDataGridView.ColumnHeadersVisible = false;
            resources.ApplyResources(this.fieldsDataGridView, "fieldsDataGridView");
            this.fieldsDataGridView.MultiSelect = false;
            this.fieldsDataGridView.Name = "fieldsDataGridView";
            this.fieldsDataGridView.ReadOnly = true;
            this.fieldsDataGridView.RowHeadersVisible = false;
            this.fieldsDataGridView.VirtualMode = true;
            this.fieldsDataGridView.CellValueNeeded += new System.Windows.Forms.DataGridViewCellValueEventHandler(this.fieldsDataGridView_CellValueNeeded);
            this.fieldsDataGridView.CellFormatting += new System.Windows.Forms.DataGridViewCellFormattingEventHandler(this.fieldsDataGridView_CellFormatting);
            this.fieldsDataGridView.SelectionChanged += new System.EventHandler(this.fieldsDataGridView_SelectionChanged);
            // 
            // dataSetFieldsTreeView
            // 
            resources.ApplyResources(this.dataSetFieldsTreeView, "dataSetFieldsTreeView");
            this.dataSetFieldsTreeView.Name = "dataSetFieldsTreeView";
            // 
            // sectionComboBox
            // 
            this.sectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.sectionComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.sectionComboBox, "sectionComboBox");
            this.sectionComboBox.Name = "sectionComboBox";
            this.sectionComboBox.SelectedIndexChanged += new System.EventHandler(this.sectionComboBox_SelectedIndexChanged);
            // 
            // deleteFieldButton
            // 
            this.deleteFieldButton.Image = global::Brilerex.Utilities.DataExport.Properties.Resources.BuilderDialog_delete;
            resources.ApplyResources(this.deleteFieldButton, "deleteFieldButton");
            this.deleteFieldButton.Name = "deleteFieldButton";
            this.deleteFieldButton.UseVisualStyleBackColor = true;
            this.deleteFieldButton.Click += new System.EventHandler(this.deleteFieldButton_Click);
            // 
            // moveFieldDownButton
            // 
            this.moveFieldDownButton.Image = global::Brilerex.Utilities.DataExport.Properties.Resources.BuilderDialog_movedown;
            resources.ApplyResources(this.moveFieldDownButton, "moveFieldDownButton");
            this.moveFieldDownButton.Name = "moveFieldDownButton";
            this.moveFieldDownButton.UseVisualStyleBackColor = true;
            this.moveFieldDownButton.Click += new System.EventHandler(this.moveFieldDownButton_Click);
            // 
            // moveFieldUpButton
            // 
            this.moveFieldUpButton.Image = global::Brilerex.Utilities.DataExport.Properties.Resources.BuilderDialog_moveup;
            resources.ApplyResources(this.moveFieldUpButton, "moveFieldUpButton");
            this.moveFieldUpButton.Name = "moveFieldUpButton";
            this.moveFieldUpButton.UseVisualStyleBackColor = true;
            this.moveFieldUpButton.Click += new System.EventHandler(this.moveFieldUpButton_Click);
            // 
            // addFieldButton
            // 
            this.addFieldButton.Image = global::Brilerex.Utilities.DataExport.Properties.Resources.BuilderDialog_add;
            resources.ApplyResources(this.addFieldButton, "addFieldButton");
            this.addFieldButton.Name = "addFieldButton";
            this.addFieldButton.UseVisualStyleBackColor = false;
            this.addFieldButton.Click += new System.EventHandler(this.addFieldButton_Click);
            // 
            // ExportSchemaEditor
            // 
            this.AcceptButton = this.okButton;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.cancelButton;
            this.Controls.Add(this.schemaEditorTabControl);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.okButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ExportSchemaEditor";
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.ExportSchemaEditor_Load);
            this.schemaEditorTabControl.ResumeLayout(false);
            this.fileAndSectionsTabPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.sectionsDataGridView)).EndInit();
            this.fieldsTabPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.fieldsDataGridView)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button okButton;
        private System.Windows.Forms.Button cancelButton;
        private System.Windows.Forms.TabControl schemaEditorTabControl;
        private System.Windows.Forms.TabPage fileAndSectionsTabPage;
        private System.Windows.Forms.TabPage fieldsTabPage;
        private System.Windows.Forms.PropertyGrid fieldPropertyGrid;
        private System.Windows.Forms.DataGridView fieldsDataGridView;
        private System.Windows.Forms.TreeView dataSetFieldsTreeView;
        private System.Windows.Forms.Button deleteFieldButton;
        private System.Windows.Forms.ComboBox sectionComboBox;
        private System.Windows.Forms.Button moveFieldDownButton;
        private System.Windows.Forms.Button moveFieldUpButton;
        private System.Windows.Forms.Button addFieldButton;
        private System.Windows.Forms.PropertyGrid sectionPropertyGrid;
        private System.Windows.Forms.DataGridView sectionsDataGridView;
        private System.Windows.Forms.Button deleteSectionButton;
        private System.Windows.Forms.Button moveSectionDownButton;
        private System.Windows.Forms.Button moveSectionUpButton;
        private System.Windows.Forms.Button newSectionButton;
    }
}
