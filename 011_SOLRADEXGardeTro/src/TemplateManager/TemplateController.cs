/*
 * Keeps, for one structure, a registry of template database files and moves parameter values
 * between the structure and those files. The registry is ConTemplate.xml in templatePath. In it, a
 * table named after the structure lists each database file with its Discription and an isDefault
 * flag. The flagged file is where templates are saved to and applied from. The constructors wire
 * the save button, view button and combo box, then Initialize either seeds the registry and the
 * user database on first use or fills the combo box. The save and view dialogs call back through
 * events into SaveTemplate and the database list handlers, and a change of combo box text writes
 * the matching template row back into the structure. Every file access goes through ReadDataSet
 * and WriteDataSet, which share the fileStream field; most operations reload the shared data field
 * from disk and null it afterwards, so no DataSet state is meant to survive between calls.
 */
namespace TemplateManager
{
    using SOLRADEX.GardeTro;
    using DatabaseListEvents;
    using DatabaseTemplates;
    using ListViewEvents;
    using TemplateSaveEvents;
    using TemplateSaving;
    using TemplateViewer;
    using System;
    using System.Collections;
    using System.Data;
    using System.IO;
    using System.Windows.Forms;
    using System.Xml;

    /// <summary>
    /// Works only through the controls and structure passed in; it owns no form of its own and
    /// opens the save, view and add dialogs modally on demand.
    /// </summary>
    internal class TemplateController
    {
        /// <summary>
        /// Structure whose Parameters and BoltParameters are written into template rows and
        /// overwritten when a template is applied.
        /// </summary>
        private RbcsStructure structure;
        private Button saveButton;
        private Button viewButton;
        private ComboBox templateComboBox;
        /// <summary>
        /// Set only by the collection constructor; its first element becomes structure.
        /// </summary>
        private RbcsCollection<RbcsStructure> structures;
        /// <summary>
        /// Scratch DataSet reloaded by most methods from one file at a time; its contents are not
        /// to be relied on after another method has run.
        /// </summary>
        private DataSet data;
        /// <summary>
        /// Reassigned by each ReadDataSet and WriteDataSet call and closed inside them on their
        /// normal paths.
        /// </summary>
        private FileStream fileStream;
        /// <summary>
        /// Table name used both in ConTemplate.xml and in each database file, so several structure
        /// kinds can share the same files without mixing rows.
        /// </summary>
        private string structureName;
        /// <summary>
        /// Folder holding ConTemplate.xml and all database files; names are joined to it with a
        /// backslash.
        /// </summary>
        private string templatePath;
        /// <summary>
        /// These four values come from the save dialog and are kept in fields because SaveTemplate
        /// reads them from here rather than taking parameters.
        /// </summary>
        private string templateName;
        private string templateNumber;
        private string templateQuantity;
        private string templateMark;
        /// <summary>
        /// List exchanged with the view and add dialogs; RemoveDatabase, SetDefaultDatabase,
        /// CreateDatabaseFile and RegisterDatabase read the selected or entered database from its
        /// first item.
        /// </summary>
        private ListView databaseList;
        private ListView templateList;
        /// <summary>
        /// File name of the default database found by the last LoadDatabases run, or empty when no
        /// registry row is flagged.
        /// </summary>
        private string defaultDatabase;
        /// <summary>
        /// GetChecked value taken from the view dialog when adding; true means the add dialog
        /// creates a new file from a typed name instead of picking an existing file.
        /// </summary>
        private bool nameFixed;

        /// <summary>
        /// Handlers are attached before Initialize, so the combo box reset done while filling it
        /// can already reach OnTemplateTextChanged. The ref parameter is only read; the field
        /// stores the reference.
        /// </summary>
        public TemplateController(ref RbcsStructure structure, Button saveButton, Button viewButton, ComboBox templateComboBox)
        {
            this.structure = structure;
            this.saveButton = saveButton;
            this.saveButton.Click += new EventHandler(this.OnSaveButtonClick);
            this.viewButton = viewButton;
            this.viewButton.Click += new EventHandler(this.OnViewButtonClick);
            this.templateComboBox = templateComboBox;
            this.templateComboBox.TextChanged += new EventHandler(this.OnTemplateTextChanged);
            // A null temp path falls back to the C: drive root.
            this.templatePath = GardeTro.pathTemp;
            if (this.templatePath == null)
            {
                this.templatePath = "C:\\";
            }
            this.structureName = this.structure.Name();
            this.Initialize();
        }

        /// <summary>
        /// Same wiring as the single-structure constructor, using element 0 of the collection for
        /// both the structure and the table name.
        /// </summary>
        public TemplateController(ref RbcsCollection<RbcsStructure> structures, Button saveButton, Button viewButton, ComboBox templateComboBox)
        {
            this.structures = structures;
            this.structure = this.structures[0];
            this.saveButton = saveButton;
            this.saveButton.Click += new EventHandler(this.OnSaveButtonClick);
            this.viewButton = viewButton;
            this.viewButton.Click += new EventHandler(this.OnViewButtonClick);
            this.templateComboBox = templateComboBox;
            this.templateComboBox.TextChanged += new EventHandler(this.OnTemplateTextChanged);
            this.templatePath = GardeTro.pathTemp;
            if (this.templatePath == null)
            {
                this.templatePath = "C:\\";
            }
            this.structureName = this.structures[0].Name();
            this.Initialize();
        }

        /// <summary>
        /// Only drops references; it detaches no event handlers and closes nothing.
        /// </summary>
        ~TemplateController()
        {
            this.structure = null;
            this.structures = null;
            this.viewButton = null;
            this.saveButton = null;
            this.templateComboBox = null;
            this.databaseList = null;
            this.templateList = null;
            this.fileStream = null;
            this.data = null;
        }

        /// <summary>
        /// Makes sure the registry has a table for this structure. On first use it writes a table
        /// whose single default row points to Usr&lt;structureName&gt;.xml and creates that file;
        /// otherwise it fills the combo box from the flagged database. Any exception is swallowed,
        /// leaving the combo box as it was.
        /// </summary>
        private void Initialize()
        {
            this.data = this.ReadDataSet("ConTemplate.xml");
            try
            {
                bool hasLoaded = false;
                // Namespace and name are set before any write so the registry file is saved under
                // them.
                this.data.Namespace = "Templates service";
                this.data.DataSetName = "XML service";
                // Built up front but only used when the registry has no table for this structure
                // yet.
                DataTable table = new DataTable(this.structureName);
                DataRow row = table.NewRow();
                string defaultName = "";
                IEnumerator enumerator = this.data.Tables.GetEnumerator();
                try
                {
                    // Scans all tables because one registry can hold tables for several
                    // structures.
                    while (enumerator.MoveNext())
                    {
                        DataTable item = (DataTable) enumerator.Current;
                        if (item.TableName == this.structureName)
                        {
                            hasLoaded = true;
                        }
                    }
                }
                finally
                {
                    IDisposable disposable = enumerator as IDisposable;
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
                // Both sides are always evaluated; with zero tables hasLoaded is also false, so in
                // effect this tests !hasLoaded.
                if ((this.data.Tables.Count == 0) | !hasLoaded)
                {
                    table.Columns.Add("Name", Type.GetType("System.String"));
                    table.Columns["Name"].AllowDBNull = false;
                    table.Columns["Name"].MaxLength = 50;
                    table.Columns.Add("isDefault", Type.GetType("System.Boolean"));
                    table.Columns["isDefault"].AllowDBNull = false;
                    table.Columns.Add("Discription", Type.GetType("System.String"));
                    table.Columns["Discription"].AllowDBNull = false;
                    table.Columns["Discription"].MaxLength = 50;
                    this.data.Tables.Add(table);
                    // For a structure named Beam this registers UsrBeam.xml as the default
                    // database.
                    row["Name"] = "Usr" + this.structureName + ".xml";
                    row["isDefault"] = true;
                    row["Discription"] = "User data base";
                    table.Rows.Add(row);
                }
                else
                {
                    // If several rows are flagged, the last one wins because each match overwrites
                    // defaultName.
                    foreach (DataRow row2 in this.data.Tables[this.structureName].Rows)
                    {
                        if ((bool) row2[this.data.Tables[this.structureName].Columns["isDefault"]])
                        {
                            defaultName = (string) row2[this.data.Tables[this.structureName].Columns["Name"]];
                        }
                    }
                }
                // First-run branch: the registry is saved first, then the user database is created
                // with an empty structure table and a Discription table holding one row.
                if (!hasLoaded)
                {
                    this.WriteDataSet("ConTemplate.xml", this.data);
                    this.data = null;
                    // ReadDataSet creates the file empty if it does not exist, so this normally
                    // returns an empty DataSet. If the file already holds a table with this name,
                    // Tables.Add throws and the catch below stops without writing it.
                    this.data = this.ReadDataSet("Usr" + this.structureName + ".xml");
                    this.data.Namespace = "Templates service";
                    this.data.DataSetName = "Usr" + this.structureName + ".xml";
                    table = new DataTable(this.structureName);
                    this.data.Tables.Add(table);
                    table = new DataTable("Discription");
                    this.data.Tables.Add(table);
                    DataRow next = table.NewRow();
                    table.Columns.Add("Discription", Type.GetType("System.String"));
                    table.Columns["Discription"].AllowDBNull = false;
                    table.Columns["Discription"].MaxLength = 50;
                    next["Discription"] = "User data base";
                    table.Rows.Add(next);
                    this.WriteDataSet("Usr" + this.structureName + ".xml", this.data);
                }
                else
                {
                    // The combo box is filled only when the registry already knew this structure;
                    // on first run the new database has no templates anyway.
                    this.FillTemplateComboBox(defaultName, this.templateComboBox.Text);
                }
                this.data = null;
            }
            catch (Exception)
            {
                // Failures in reading, schema building or writing end here silently.
                this.data = null;
            }
        }

        /// <summary>
        /// The dialog reports each save attempt through Saved; SaveTemplate's result, false on a
        /// declined overwrite or any failure, is handed back through SetShouldClose.
        /// </summary>
        private void OnSaveButtonClick(object sender, EventArgs e)
        {
            TemplateSaveForm form = new TemplateSaveForm();
            form.Saved += new EventHandler<TemplateSaveEventArgs>(this.OnTemplateSaved);
            form.ShowDialog();
        }

        /// <summary>
        /// Add and Create requests share one handler; the GetChecked value read in OnAddRequested
        /// tells them apart.
        /// </summary>
        private void OnViewButtonClick(object sender, EventArgs e)
        {
            TemplateViewForm form = new TemplateViewForm();
            form.DataRequested += new EventHandler<TemplateEventArgs>(this.OnDataRequested);
            form.AddRequested += new EventHandler<TemplateEventArgs>(this.OnAddRequested);
            form.CreateRequested += new EventHandler<TemplateEventArgs>(this.OnAddRequested);
            form.TemplateSelected += new EventHandler<TemplateEventArgs>(this.OnTemplateSelected);
            form.RemoveRequested += new EventHandler<TemplateEventArgs>(this.OnRemoveRequested);
            form.SetDefaultRequested += new EventHandler<TemplateEventArgs>(this.OnSetDefaultRequested);
            form.ShowDialog();
            // The dialog can change the default database, so the combo box is refilled from
            // whatever the registry flags after it closes.
            this.FillTemplateComboBox(this.GetDefaultDatabase(), this.templateComboBox.Text);
        }

        /// <summary>
        /// HideParameterEvents is set only while ApplyTemplate writes values, and it is cleared
        /// before ReCalcParameters runs once on the structure.
        /// </summary>
        private void OnTemplateTextChanged(object sender, EventArgs e)
        {
            GardeTro.HideParameterEvents = true;
            this.ApplyTemplate(this.templateComboBox.Text);
            GardeTro.HideParameterEvents = false;
            this.structure.ReCalcParameters();
        }

        /// <summary>
        /// The four values are stored in fields first because SaveTemplate reads them from there.
        /// </summary>
        private void OnTemplateSaved(object sender, TemplateSaveEventArgs e)
        {
            this.templateName = e.GetName();
            this.templateNumber = e.GetNumber();
            this.templateQuantity = e.GetQuantity();
            this.templateMark = e.GetMark();
            e.SetShouldClose(this.SaveTemplate());
        }

        /// <summary>
        /// Saves the structure's current values as a row named templateName in the default
        /// database. An empty table gets its columns built first, and an existing name asks before
        /// being replaced. Returns true after writing, false when the user declines or any step
        /// throws.
        /// </summary>
        private bool SaveTemplate()
        {
            string defaultName = "";
            string defaultDiscription = "";
            this.data = this.ReadDataSet("ConTemplate.xml");
            // Default lookup as in Initialize: the last flagged row wins, and its description is
            // copied onto the saved row.
            foreach (DataRow row in this.data.Tables[this.structureName].Rows)
            {
                if ((bool) row[this.data.Tables[this.structureName].Columns["isDefault"]])
                {
                    defaultName = (string) row[this.data.Tables[this.structureName].Columns["Name"]];
                    defaultDiscription = (string) row[this.data.Tables[this.structureName].Columns["Discription"]];
                }
            }
            this.data = null;
            this.data = this.ReadDataSet(defaultName);
            try
            {
                int j;
                // The string indexer of DataTableCollection returns null for a missing name, which
                // is why a new table is created here.
                DataTable table = this.data.Tables[this.structureName];
                if (table == null)
                {
                    table = new DataTable(this.structureName);
                    this.data.Tables.Add(table);
                }
                DataRow row2 = table.NewRow();
                // Columns are defined only when the table has no rows, so the column layout is
                // fixed by the first template saved into it.
                if ((this.data.Tables.Count == 0) | (this.data.Tables[this.structureName].Rows.Count == 0))
                {
                    table.Columns.Add("Name", Type.GetType("System.String"));
                    table.Columns["Name"].AllowDBNull = false;
                    table.Columns["Name"].MaxLength = 50;
                    table.Columns.Add("N", Type.GetType("System.String"));
                    table.Columns["N"].AllowDBNull = true;
                    table.Columns["N"].MaxLength = 50;
                    table.Columns.Add("Q", Type.GetType("System.String"));
                    table.Columns["Q"].AllowDBNull = true;
                    table.Columns["Q"].MaxLength = 50;
                    table.Columns.Add("M", Type.GetType("System.String"));
                    table.Columns["M"].AllowDBNull = true;
                    table.Columns["M"].MaxLength = 50;
                    // Each parameter gets a column named by its Index; for two parameters with
                    // indices 3 and 7 the columns are "3" and "7". ApplyTemplate later reads these
                    // columns back by position, not by name.
                    for (j = 0; j < this.structure.Parameters.Count; j++)
                    {
                        table.Columns.Add(this.structure.Parameters[j].Index.ToString(), Type.GetType("System.String"));
                        table.Columns[this.structure.Parameters[j].Index.ToString()].AllowDBNull = true;
                        table.Columns[this.structure.Parameters[j].Index.ToString()].MaxLength = 50;
                    }
                    // Bolt columns are named bolt_<bolt>_<attribute>; one bolt parameter with two
                    // attributes gives bolt_0_0 and bolt_0_1.
                    for (int k = 0; k < this.structure.BoltParameters.Count; k++)
                    {
                        for (int p = 0; p < this.structure.BoltParameters[k].BoltAttributes.Count; p++)
                        {
                            table.Columns.Add("bolt_" + k.ToString() + "_" + p.ToString(), Type.GetType("System.String"));
                            table.Columns["bolt_" + k.ToString() + "_" + p.ToString()].AllowDBNull = true;
                            table.Columns["bolt_" + k.ToString() + "_" + p.ToString()].MaxLength = 50;
                        }
                    }
                    // Discription is added last, after all parameter and bolt columns.
                    table.Columns.Add("Discription", Type.GetType("System.String"));
                    table.Columns["Discription"].AllowDBNull = false;
                    table.Columns["Discription"].MaxLength = 50;
                    row2["Name"] = this.templateName;
                    row2["N"] = this.templateNumber;
                    row2["Q"] = this.templateQuantity;
                    row2["M"] = this.templateMark;
                    for (j = 0; j < this.structure.Parameters.Count; j++)
                    {
                        row2[this.structure.Parameters[j].Index.ToString()] = this.structure.Parameters[j].TextValue;
                    }
                    for (int m = 0; m < this.structure.BoltParameters.Count; m++)
                    {
                        for (int n = 0; n < this.structure.BoltParameters[m].BoltAttributes.Count; n++)
                        {
                            row2["bolt_" + m.ToString() + "_" + n.ToString()] = this.structure.BoltParameters[m].BoltAttributes[n].ToString();
                        }
                    }
                    row2["Discription"] = defaultDiscription;
                    table.Rows.Add(row2);
                }
                else
                {
                    try
                    {
                        // Quotes are doubled for the filter expression, so a name A'B becomes
                        // Name='A''B'.
                        DataRow[] matches = this.data.Tables[this.structureName].Select("Name='" + EscapeFilterValue(this.templateName) + "'");
                        // An empty match array makes this index throw, and the catch turns that
                        // into "not found".
                        row2 = matches[0];
                    }
                    catch (IndexOutOfRangeException)
                    {
                        row2 = null;
                    }
                    // New name: the row is appended with the same fields as on a first save.
                    if (row2 == null)
                    {
                        row2 = this.data.Tables[this.structureName].NewRow();
                        row2["Name"] = this.templateName;
                        row2["N"] = this.templateNumber;
                        row2["Q"] = this.templateQuantity;
                        row2["M"] = this.templateMark;
                        for (j = 0; j < this.structure.Parameters.Count; j++)
                        {
                            row2[this.structure.Parameters[j].Index.ToString()] = this.structure.Parameters[j].TextValue;
                        }
                        for (int s = 0; s < this.structure.BoltParameters.Count; s++)
                        {
                            for (int u = 0; u < this.structure.BoltParameters[s].BoltAttributes.Count; u++)
                            {
                                row2["bolt_" + s.ToString() + "_" + u.ToString()] = this.structure.BoltParameters[s].BoltAttributes[u].ToString();
                            }
                        }
                        row2["Discription"] = defaultDiscription;
                        this.data.Tables[this.structureName].Rows.Add(row2);
                    }
                    else
                    {
                        // Existing name: Yes replaces the row, while No and Cancel return false
                        // without writing anything.
                        MessageBoxButtons buttons = MessageBoxButtons.YesNoCancel;
                        DialogResult answer = MessageBox.Show(SOLRADEX.GardeTro.Resources.Strings.RbcsRes.MessageTextQuestion, SOLRADEX.GardeTro.Resources.Strings.RbcsRes.MessageTextQuestion, buttons, MessageBoxIcon.Question);
                        DialogResult result = answer;
                        switch (result)
                        {
                            case DialogResult.Yes:
                            {
                                DataRow row3 = this.data.Tables[this.structureName].NewRow();
                                row3["Name"] = this.templateName;
                                row3["N"] = this.templateNumber;
                                row3["Q"] = this.templateQuantity;
                                row3["M"] = this.templateMark;
                                for (int x = 0; x < this.structure.Parameters.Count; x++)
                                {
                                    row3[this.structure.Parameters[x].Index.ToString()] = this.structure.Parameters[x].TextValue;
                                }
                                for (int y = 0; y < this.structure.BoltParameters.Count; y++)
                                {
                                    for (int z = 0; z < this.structure.BoltParameters[y].BoltAttributes.Count; z++)
                                    {
                                        row3["bolt_" + y.ToString() + "_" + z.ToString()] = this.structure.BoltParameters[y].BoltAttributes[z].ToString();
                                    }
                                }
                                row3["Discription"] = defaultDiscription;
                                // Replacing removes the old row and appends the new one, so the
                                // template moves to the end of the list.
                                this.data.Tables[this.structureName].Rows.Remove(row2);
                                this.data.Tables[this.structureName].Rows.Add(row3);
                                break;
                            }
                            default:
                                if (result != DialogResult.No)
                                {
                                    if (result != DialogResult.Cancel)
                                    {
                                        break;
                                    }
                                    this.data = null;
                                    return false;
                                }
                                this.data = null;
                                return false;
                        }
                    }
                }
                // The whole file is rewritten with its schema; the success flag of the write is
                // not checked.
                this.WriteDataSet(defaultName, this.data);
            }
            catch (Exception)
            {
                // Any exception, such as a value for a column the table lacks, ends the save with
                // false.
                this.data = null;
                return false;
            }
            // The combo box is rebuilt so a new or replaced name appears in it.
            this.FillTemplateComboBox(defaultName, this.templateName);
            return true;
        }

        /// <summary>
        /// Handled reflects the result of LoadDatabases; the lists and the default name are passed
        /// even when it failed.
        /// </summary>
        private void OnDataRequested(object sender, TemplateEventArgs e)
        {
            e.SetHandled(this.LoadDatabases());
            e.SetListView(this.databaseList);
            e.SetOtherListView(this.templateList);
            e.SetName(this.defaultDatabase);
        }

        /// <summary>
        /// Rebuilds both lists from scratch: one database item per registry row with Discription,
        /// Name and an "x" mark for the default, then the templates of the default database.
        /// Returns false only when reading the registry rows throws, for instance when there is no
        /// table for this structure.
        /// </summary>
        private bool LoadDatabases()
        {
            string defaultName = "";
            this.databaseList = new ListView();
            this.templateList = new ListView();
            this.defaultDatabase = "";
            this.data = this.ReadDataSet("ConTemplate.xml");
            try
            {
                foreach (DataRow row in this.data.Tables[this.structureName].Rows)
                {
                    ListViewItem item = new ListViewItem();
                    item.SubItems[0].Text = (string) row[this.data.Tables[this.structureName].Columns["Discription"]];
                    item.SubItems.Add((string) row[this.data.Tables[this.structureName].Columns["Name"]]);
                    // With more than one flagged row, defaultDatabase ends as the last one and
                    // only its templates are loaded.
                    if ((bool) row[this.data.Tables[this.structureName].Columns["isDefault"]])
                    {
                        item.SubItems.Add("x");
                        defaultName = (string) row[this.data.Tables[this.structureName].Columns["Name"]];
                        this.defaultDatabase = defaultName;
                    }
                    else
                    {
                        item.SubItems.Add("");
                    }
                    this.databaseList.Items.Add(item);
                    item = null;
                }
                this.data = null;
                // With no flagged row the template list stays empty and the method still reports
                // success.
                if (defaultName != "")
                {
                    // LoadTemplates appends to templateList, which was replaced by a new empty
                    // list above; its result is not used.
                    this.LoadTemplates(defaultName);
                    return true;
                }
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Takes the dialog's list and GetChecked value, then runs the add dialog, whose callbacks
        /// update the registry. Afterwards it rebuilds both lists for the view dialog.
        /// </summary>
        private void OnAddRequested(object sender, TemplateEventArgs e)
        {
            this.databaseList = new ListView();
            this.databaseList = e.GetListView();
            this.nameFixed = e.GetChecked();
            DatabaseTemplateAddForm form = new DatabaseTemplateAddForm();
            form.DataRequested += new EventHandler<DatabaseListEventArgs>(this.OnDatabaseDataRequested);
            form.Confirmed += new EventHandler<DatabaseListEventArgs>(this.OnDatabaseConfirmed);
            form.ShowDialog();
            e.SetHandled(this.LoadDatabases());
            e.SetListView(this.databaseList);
            e.SetOtherListView(this.templateList);
            e.SetName(this.defaultDatabase);
        }

        /// <summary>
        /// Loads the templates of the database named by the event into a fresh list;
        /// defaultDatabase is cleared here and not refilled.
        /// </summary>
        private void OnTemplateSelected(object sender, TemplateEventArgs e)
        {
            this.templateList = new ListView();
            this.defaultDatabase = "";
            e.SetHandled(this.LoadTemplates(e.GetName()));
            e.SetOtherListView(this.templateList);
        }

        /// <summary>
        /// Appends one item per row with the Name, N, Q and M of the given file. A missing
        /// structure table or a null cell throws in the loop and returns false, keeping the items
        /// added before it.
        /// </summary>
        private bool LoadTemplates(string fileName)
        {
            string selectedFile = fileName;
            // A file that does not exist is created empty through ReadDataSet.
            this.data = this.ReadDataSet(selectedFile);
            try
            {
                foreach (DataRow row in this.data.Tables[this.structureName].Rows)
                {
                    ListViewItem item = new ListViewItem();
                    item.SubItems[0].Text = (string) row[this.data.Tables[this.structureName].Columns["Name"]];
                    item.SubItems.Add((string) row[this.data.Tables[this.structureName].Columns["N"]]);
                    item.SubItems.Add((string) row[this.data.Tables[this.structureName].Columns["Q"]]);
                    item.SubItems.Add((string) row[this.data.Tables[this.structureName].Columns["M"]]);
                    this.templateList.Items.Add(item);
                    item = null;
                }
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// The dialog's list is taken over first because RemoveDatabase reads the selection from
        /// its first item.
        /// </summary>
        private void OnRemoveRequested(object sender, TemplateEventArgs e)
        {
            this.databaseList = e.GetListView();
            e.SetHandled(this.RemoveDatabase());
            e.SetListView(this.databaseList);
            e.SetOtherListView(this.templateList);
        }

        /// <summary>
        /// Removes a database's registry entry, looked up by the Text of the first list item; the
        /// file itself stays on disk. A default entry is removed only after a Yes. The default flag
        /// then moves to Usr&lt;structureName&gt;.xml, or, when that entry is gone, to the first
        /// remaining row. After writing it reloads both lists and returns true; not found, declined
        /// or failed returns false.
        /// </summary>
        private bool RemoveDatabase()
        {
            try
            {
                DataRow[] matches;
                // An empty list throws here, and the outer catch returns false.
                string defaultName = this.databaseList.Items[0].Text;
                this.data = this.ReadDataSet("ConTemplate.xml");
                try
                {
                    matches = this.data.Tables[this.structureName].Select("Name='" + EscapeFilterValue(defaultName) + "'");
                    // No match makes this index throw IndexOutOfRangeException, which the inner
                    // catch handles.
                    DataRow row = matches[0];
                    matches = null;
                    bool defvalue = (bool) row[this.data.Tables[this.structureName].Columns["isDefault"]];
                    if (!defvalue)
                    {
                        this.data.Tables[this.structureName].Rows.Remove(row);
                    }
                    else
                    {
                        MessageBoxButtons buttons = MessageBoxButtons.YesNoCancel;
                        DialogResult answer = MessageBox.Show(SOLRADEX.GardeTro.Resources.Strings.RbcsRes.MessageTextRemQuestion, SOLRADEX.GardeTro.Resources.Strings.RbcsRes.MessageTextRemQuestion, buttons, MessageBoxIcon.Question);
                        DialogResult result = answer;
                        switch (result)
                        {
                            case DialogResult.Yes:
                                this.data.Tables[this.structureName].Rows.Remove(row);
                                matches = this.data.Tables[this.structureName].Select("Name='Usr" + EscapeFilterValue(this.structureName) + ".xml'");
                                if (matches.Length == 0)
                                {
                                    // Rows[0] throws when no rows remain, so removing the last
                                    // entry returns false without writing.
                                    row = this.data.Tables[this.structureName].Rows[0];
                                    row[this.data.Tables[this.structureName].Columns["isDefault"]] = true;
                                }
                                else
                                {
                                    row = matches[0];
                                    matches = null;
                                    row[this.data.Tables[this.structureName].Columns["isDefault"]] = true;
                                }
                                break;

                            default:
                                if (result != DialogResult.No)
                                {
                                    if (result != DialogResult.Cancel)
                                    {
                                        break;
                                    }
                                    this.data = null;
                                    return false;
                                }
                                this.data = null;
                                return false;
                        }
                    }
                    this.WriteDataSet("ConTemplate.xml", this.data);
                    this.data = null;
                    // Lists are rebuilt so the caller's SetListView gets the updated registry; the
                    // result of this reload is ignored.
                    this.LoadDatabases();
                    return true;
                }
                catch (IndexOutOfRangeException)
                {
                    this.data = null;
                    return false;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// The dialog's list is taken first because SetDefaultDatabase reads the chosen entry from
        /// its first item.
        /// </summary>
        private void OnSetDefaultRequested(object sender, TemplateEventArgs e)
        {
            this.databaseList = e.GetListView();
            e.SetHandled(this.SetDefaultDatabase());
            e.SetListView(this.databaseList);
            e.SetOtherListView(this.templateList);
        }

        /// <summary>
        /// Clears isDefault on every registry row and sets it on the row named by the first list
        /// item, so exactly one row is flagged after a successful write. If no row matches, the
        /// cleared flags are discarded without writing and false is returned.
        /// </summary>
        private bool SetDefaultDatabase()
        {
            try
            {
                DataRow[] matches;
                string defaultName = this.databaseList.Items[0].Text;
                this.data = this.ReadDataSet("ConTemplate.xml");
                try
                {
                    foreach (DataRow row in this.data.Tables[this.structureName].Rows)
                    {
                        row[this.data.Tables[this.structureName].Columns["isDefault"]] = false;
                    }
                    matches = this.data.Tables[this.structureName].Select("Name='" + EscapeFilterValue(defaultName) + "'");
                    DataRow row2 = matches[0];
                    row2[this.data.Tables[this.structureName].Columns["isDefault"]] = true;
                    this.WriteDataSet("ConTemplate.xml", this.data);
                    this.data = null;
                    // Same reload as in RemoveDatabase, so the returned list shows the new default
                    // mark.
                    this.LoadDatabases();
                    return true;
                }
                catch (IndexOutOfRangeException)
                {
                    this.data = null;
                    return false;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// When a new file is to be created no list of existing files is offered, and the event's
        /// Loaded and Items stay unset.
        /// </summary>
        private void OnDatabaseDataRequested(object sender, DatabaseListEventArgs e)
        {
            this.databaseList = new ListView();
            e.SetNameFixed(this.nameFixed);
            if (!this.nameFixed)
            {
                e.SetLoaded(this.FindDatabaseFiles());
                e.SetItems(this.databaseList);
            }
        }

        /// <summary>
        /// Lists the XML files in templatePath that hold a table for this structure and are not yet
        /// in the registry. Each item has the file name, the name without extension and a
        /// description. Files that fail to read or lack the table are skipped; the method returns
        /// true whenever it finishes.
        /// </summary>
        private bool FindDatabaseFiles()
        {
            this.data = this.ReadDataSet("ConTemplate.xml");
            // Names already registered, compared exactly against each file name below.
            ArrayList reservedFiles = new ArrayList();
            foreach (DataRow row in this.data.Tables[this.structureName].Rows)
            {
                reservedFiles.Add((string) row[this.data.Tables[this.structureName].Columns["Name"]]);
            }
            this.data = null;
            string[] files = Directory.GetFiles(this.templatePath);
            ArrayList xmlFiles = new ArrayList();
            for (int j = 0; j < files.Length; j++)
            {
                string filename = Path.GetFileName(files[j]);
                try
                {
                    // The comparison is ordinal and case-sensitive, so A.XML is skipped. Names
                    // shorter than four characters make Substring throw and are skipped by the
                    // empty catch.
                    if (string.Equals(filename.Substring(filename.Length - 4), ".xml") & !string.Equals(filename, "ConTemplate.xml"))
                    {
                        xmlFiles.Add(filename);
                    }
                }
                catch (Exception)
                {
                }
            }
            IEnumerator enumerator = xmlFiles.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    string name = (string) enumerator.Current;
                    // The file exists at this point, so ReadDataSet only opens and reads it.
                    this.data = this.ReadDataSet(name);
                    try
                    {
                        // A file without this structure's table gives null here; the property
                        // access throws and the empty catch skips the file.
                        if ((this.data.Tables[this.structureName].TableName == this.structureName) & this.IsNotRegistered(name, reservedFiles))
                        {
                            ListViewItem item = new ListViewItem();
                            item.SubItems[0].Text = name;
                            // For Beams.xml the second column shows Beams.
                            item.SubItems.Add(name.Substring(0, name.Length - 4));
                            try
                            {
                                // The description is taken from a Discription table when there is
                                // one. When that table is missing the access throws, and the
                                // fallback takes the Discription column from every row of the
                                // structure table instead.
                                foreach (DataRow row2 in this.data.Tables["Discription"].Rows)
                                {
                                    item.SubItems.Add((string) row2[this.data.Tables["Discription"].Columns["Discription"]]);
                                }
                            }
                            catch (Exception)
                            {
                                IEnumerator enumerator3 = this.data.Tables[this.structureName].Rows.GetEnumerator();
                                try
                                {
                                    while (enumerator3.MoveNext())
                                    {
                                        DataRow descriptionRow = (DataRow) enumerator3.Current;
                                        item.SubItems.Add((string) descriptionRow[this.data.Tables[this.structureName].Columns["Discription"]]);
                                    }
                                }
                                finally
                                {
                                    IDisposable disposable2 = enumerator3 as IDisposable;
                                    if (disposable2 != null)
                                    {
                                        disposable2.Dispose();
                                    }
                                }
                            }
                            this.databaseList.Items.Add(item);
                            item = null;
                        }
                    }
                    catch (Exception)
                    {
                    }
                    this.data = null;
                }
            }
            finally
            {
                IDisposable disposable = enumerator as IDisposable;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
            return true;
        }

        /// <summary>
        /// Exact, case-sensitive comparison; returns false at the first equal name.
        /// </summary>
        private bool IsNotRegistered(string name, ArrayList buildinName)
        {
            foreach (string item in buildinName)
            {
                if (item.Equals(name))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Registers the database chosen or typed in the add dialog. With GetNameFixed, a new file
        /// named after the first item's Text is created. If the registry already lists that file,
        /// Yes replaces both the entry and the file, No changes nothing and reports success, and
        /// Cancel reports failure.
        /// </summary>
        private void OnDatabaseConfirmed(object sender, DatabaseListEventArgs e)
        {
            this.databaseList = new ListView();
            this.databaseList = e.GetItems();
            bool isTheSameName = false;
            // Duplicates are checked only when a name was typed; otherwise isTheSameName stays
            // false and the chosen entry goes straight to RegisterDatabase.
            if (e.GetNameFixed())
            {
                this.data = this.ReadDataSet("ConTemplate.xml");
                foreach (DataRow row in this.data.Tables[this.structureName].Rows)
                {
                    if (row[this.data.Tables[this.structureName].Columns["Name"]].ToString().CompareTo(this.databaseList.Items[0].Text + ".xml") == 0)
                    {
                        isTheSameName = true;
                    }
                }
                this.data = null;
            }
            if (isTheSameName)
            {
                MessageBoxButtons buttons = MessageBoxButtons.YesNoCancel;
                DialogResult answer = MessageBox.Show(SOLRADEX.GardeTro.Resources.Strings.RbcsRes.MessageTextQuestion, SOLRADEX.GardeTro.Resources.Strings.RbcsRes.MessageTextQuestion, buttons, MessageBoxIcon.Question);
                DialogResult result = answer;
                switch (result)
                {
                    case DialogResult.Yes:
                    {
                        if (e.GetNameFixed())
                        {
                            string tempDiscription = this.databaseList.Items[0].Text;
                            // RemoveDatabase looks up the first item's Text as a registry name, so
                            // ".xml" is appended for the call and the typed name restored
                            // afterwards.
                            this.databaseList.Items[0].Text = this.databaseList.Items[0].Text + ".xml";
                            bool removed = this.RemoveDatabase();
                            this.databaseList.Items[0].Text = tempDiscription;
                            if (!removed)
                            {
                                e.SetLoaded(false);
                                return;
                            }
                            // The file is recreated with FileMode.Create, discarding its old
                            // templates, before it is registered again.
                            this.CreateDatabaseFile(this.databaseList.Items[0].Text);
                        }
                        e.SetLoaded(this.RegisterDatabase());
                        return;
                    }
                    case DialogResult.No:
                    {
                        e.SetLoaded(true);
                        return;
                    }
                    case DialogResult.Cancel:
                    {
                        e.SetLoaded(false);
                        return;
                    }
                }
            }
            else
            {
                if (e.GetNameFixed())
                {
                    // For a typed name the file is created first; the value reported is the one
                    // from RegisterDatabase, as it is set last.
                    e.SetLoaded(this.CreateDatabaseFile(this.databaseList.Items[0].Text));
                }
                e.SetLoaded(this.RegisterDatabase());
            }
        }

        /// <summary>
        /// Writes &lt;strName&gt;.xml with an empty table for this structure and a Discription
        /// table holding the first list item's second column. An existing file of that name is
        /// overwritten; an empty name writes nothing and returns false.
        /// </summary>
        private bool CreateDatabaseFile(string strName)
        {
            DataSet Templates_New = new DataSet();
            if (strName.CompareTo("") == 0)
            {
                return false;
            }
            Templates_New.Namespace = "Templates service";
            Templates_New.DataSetName = strName + ".xml";
            DataTable table = new DataTable(this.structureName);
            Templates_New.Tables.Add(table);
            table = new DataTable("Discription");
            Templates_New.Tables.Add(table);
            DataRow row = table.NewRow();
            table.Columns.Add("Discription", Type.GetType("System.String"));
            table.Columns["Discription"].AllowDBNull = false;
            table.Columns["Discription"].MaxLength = 50;
            row["Discription"] = this.databaseList.Items[0].SubItems[1].Text;
            table.Rows.Add(row);
            this.WriteDataSet(strName + ".xml", Templates_New);
            return true;
        }

        /// <summary>
        /// Adds a non-default registry row for &lt;Text&gt;.xml of the first list item, after
        /// checking that the file holds a table for this structure. Returns false for an empty
        /// name, a file without that table, or a failed registry update.
        /// </summary>
        private bool RegisterDatabase()
        {
            string defaultName = "";
            if (this.databaseList.Items[0].Text == "")
            {
                return false;
            }
            // A file that does not exist is created empty here, then rejected because it has no
            // table.
            this.data = this.ReadDataSet(this.databaseList.Items[0].Text + ".xml");
            DataTable table = this.data.Tables[this.structureName];
            if (table == null)
            {
                return false;
            }
            defaultName = table.TableName;
            this.data = null;
            this.data = this.ReadDataSet("ConTemplate.xml");
            try
            {
                DataRow newrow = this.data.Tables[defaultName].NewRow();
                newrow["Name"] = this.databaseList.Items[0].Text + ".xml";
                newrow["isDefault"] = false;
                // Discription comes from the first item's second column, the same text
                // CreateDatabaseFile stores in the file.
                newrow["Discription"] = this.databaseList.Items[0].SubItems[1].Text;
                this.data.Tables[defaultName].Rows.Add(newrow);
                this.WriteDataSet("ConTemplate.xml", this.data);
                this.data = null;
                return true;
            }
            catch (Exception)
            {
                this.data = null;
                return false;
            }
        }

        /// <summary>
        /// Copies the values of the template row named selectedFilename from the default database
        /// into the structure. Columns are walked in table order, skipping Name, N, Q and M, so
        /// non-bolt values go to Parameters in the order SaveTemplate created their columns. Any
        /// exception is swallowed, so values written before it stay in place.
        /// </summary>
        private void ApplyTemplate(string selectedFilename)
        {
            string selectedName = selectedFilename;
            this.data = this.ReadDataSet(this.GetDefaultDatabase());
            try
            {
                IEnumerator enumerator = this.data.Tables[this.structureName].Rows.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        DataRow row = (DataRow) enumerator.Current;
                        // String.Equals with an object argument is false for DBNull or non-string
                        // values; only the first matching row is applied because of the break
                        // below.
                        if (selectedName.Equals(row["Name"]))
                        {
                            ArrayList boltValues = new ArrayList();
                            int k = 0;
                            int j = 0;
                            IEnumerator enumerator2 = this.data.Tables[this.structureName].Columns.GetEnumerator();
                            try
                            {
                                while (enumerator2.MoveNext())
                                {
                                    DataColumn column = (DataColumn) enumerator2.Current;
                                    bool ObtainBoltData = false;
                                    // Caption defaults to the column name, since these columns are
                                    // created without one.
                                    if ((((column.Caption != "Name") && (column.Caption != "N")) && (column.Caption != "Q")) && (column.Caption != "M"))
                                    {
                                        if (column.Caption.Length > 4)
                                        {
                                            // Only columns whose names start with bolt_ count as
                                            // bolt data.
                                            if (column.Caption.Substring(0, 5) != "bolt_")
                                            {
                                                ObtainBoltData = false;
                                            }
                                            else
                                            {
                                                ObtainBoltData = true;
                                            }
                                        }
                                        else
                                        {
                                            ObtainBoltData = false;
                                        }
                                        if (!ObtainBoltData)
                                        {
                                            // The counter k counts non-bolt columns in order; it
                                            // is not taken from the Index in the column name.
                                            this.structure.Parameters[k].TextValue = (string) row[column];
                                            k++;
                                        }
                                        else if ((k == 0) || (column.Caption.Substring(0, 6) == ("bolt_" + j.ToString())))
                                        {
                                            boltValues.Add((string) row[column]);
                                        }
                                        else
                                        {
                                            this.structure.BoltParameters[j].BoltAttributes.Add(boltValues);
                                            j++;
                                        }
                                    }
                                }
                            }
                            finally
                            {
                                IDisposable disposable2 = enumerator2 as IDisposable;
                                if (disposable2 != null)
                                {
                                    disposable2.Dispose();
                                }
                            }
                            break;
                        }
                    }
                }
                finally
                {
                    IDisposable disposable = enumerator as IDisposable;
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
            }
            catch (Exception)
            {
            }
            this.data = null;
        }

        /// <summary>
        /// Opens templatePath\name, creating an empty file when it does not exist, and loads it
        /// with its inline schema. Read errors, including on the empty file just created, are
        /// swallowed and give an empty DataSet. Errors opening the file, other than a missing file,
        /// reach the caller.
        /// </summary>
        private DataSet ReadDataSet(string name)
        {
            System.Data.XmlReadMode UseMode = System.Data.XmlReadMode.Auto;
            UseMode = System.Data.XmlReadMode.ReadSchema;
            DataSet ds = new DataSet();
            try
            {
                this.fileStream = new FileStream(this.templatePath + @"\" + name, FileMode.Open);
            }
            catch (FileNotFoundException)
            {
                this.fileStream = new FileStream(this.templatePath + @"\" + name, FileMode.Create);
            }
            ds = new DataSet();
            try
            {
                XmlReaderSettings settings = new XmlReaderSettings();
                // DTDs are refused and no resolver is set, so the reader fetches no external
                // entities.
                settings.DtdProcessing = DtdProcessing.Prohibit;
                settings.XmlResolver = null;
                // By default the reader does not close the stream it was created on, which is why
                // the stream is closed explicitly below.
                using (XmlReader reader = XmlReader.Create(this.fileStream, settings))
                {
                    // ReadSchema uses the schema written by WriteDataSet, so column types such as
                    // the Boolean isDefault come back typed.
                    ds.ReadXml(reader, UseMode);
                }
            }
            catch (Exception)
            {
            }
            this.fileStream.Close();
            return ds;
        }

        /// <summary>
        /// Overwrites the file with the data and its schema; returns false on any exception instead
        /// of throwing.
        /// </summary>
        private bool WriteDataSet(string name, DataSet SaveData)
        {
            System.Data.XmlWriteMode SaveMode = System.Data.XmlWriteMode.WriteSchema;
            SaveMode = System.Data.XmlWriteMode.WriteSchema;
            try
            {
                // FileMode.Create truncates an existing file, so the DataSet must hold everything
                // the file should keep.
                this.fileStream = new FileStream(this.templatePath + @"\" + name, FileMode.Create);
                SaveData.WriteXml(this.fileStream, SaveMode);
                this.fileStream.Close();
                SaveData = null;
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Replaces the combo box items with the Name of every row in this structure's table of the
        /// given file, then clears the text.
        /// </summary>
        private void FillTemplateComboBox(string name, string SelectItem)
        {
            string filename = name;
            this.templateComboBox.Items.Clear();
            this.data = this.ReadDataSet(filename);
            IEnumerator enumerator = this.data.Tables.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    DataTable table = (DataTable) enumerator.Current;
                    if (table.TableName == this.structureName)
                    {
                        foreach (DataRow row in table.Rows)
                        {
                            this.templateComboBox.Items.Add(row["Name"]);
                        }
                    }
                }
            }
            finally
            {
                IDisposable disposable = enumerator as IDisposable;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
            // Clearing the text can raise TextChanged, which runs OnTemplateTextChanged and
            // ApplyTemplate with an empty name.
            this.templateComboBox.Text = "";
            this.data = null;
        }

        /// <summary>
        /// Returns the Name of the first flagged registry row, unlike the loops elsewhere that keep
        /// the last one. When no row is flagged it returns Usr&lt;structureName&gt;.xml. A registry
        /// without this structure's table makes the row access throw to the caller.
        /// </summary>
        private string GetDefaultDatabase()
        {
            this.data = this.ReadDataSet("ConTemplate.xml");
            foreach (DataRow row in this.data.Tables[this.structureName].Rows)
            {
                if ((bool) row[this.data.Tables[this.structureName].Columns["isDefault"]])
                {
                    return (string) row[this.data.Tables[this.structureName].Columns["Name"]];
                }
            }
            return ("Usr" + this.structureName + ".xml");
        }

        /// <summary>
        /// Prepares a value for a DataTable.Select string literal by doubling single quotes; null
        /// becomes an empty string, which matches only rows whose Name is empty.
        /// </summary>
        private static string EscapeFilterValue(string value)
        {
            if (value == null)
            {
                return "";
            }
            return value.Replace("'", "''");
        }
    }
}
