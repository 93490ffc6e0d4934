/*
 * Defines a typed DataSet that holds a single table, sales, with five columns: First (bool),
 * Branch and Terminal (decimal), DTFinal (DateTime) and PLU (string). Constructing DataSet1 builds
 * the table and adds it to the set's Tables while the set is marked as initializing. The table
 * overrides the row factory so that every row it creates is a salesRow, which is the type
 * FoxProOut's batch methods take.
 */
namespace Archive_Importer {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    [global::System.Serializable()]
    [global::System.ComponentModel.DesignerCategoryAttribute("code")]
    [global::System.Xml.Serialization.XmlRootAttribute("DataSet1")]
    public partial class DataSet1 : global::System.Data.DataSet {
        
        /// <summary>
        /// Created in InitClass and returned by the sales property.
        /// </summary>
        private salesDataTable tablesales;
        
        public DataSet1() {
            // InitClass runs between BeginInit and EndInit, so the table is added while the
            // DataSet is flagged as initializing.
            this.BeginInit();
            this.InitClass();
            this.EndInit();
        }
        
        public salesDataTable sales {
            get {
                return this.tablesales;
            }
        }
        
        private void InitClass() {
            this.DataSetName = "DataSet1";
            // The table's own constructor names it "sales" and adds its columns, so it is complete
            // before it joins the set.
            this.tablesales = new salesDataTable();
            base.Tables.Add(this.tablesales);
        }
        
        /// <summary>
        ///Represents the strongly named DataTable class.
        ///</summary>
        [global::System.Serializable()]
        public partial class salesDataTable : global::System.Data.DataTable {
            
            private global::System.Data.DataColumn columnFirst;
            
            private global::System.Data.DataColumn columnBranch;
            
            private global::System.Data.DataColumn columnTerminal;
            
            private global::System.Data.DataColumn columnDTFinal;
            
            private global::System.Data.DataColumn columnPLU;
            
            public salesDataTable() {
                this.TableName = "sales";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }
            
            /// <summary>
            /// DataTable calls this whenever NewRow or a load creates a row, so rows of this table
            /// can be cast to salesRow.
            /// </summary>
            protected override global::System.Data.DataRow NewRowFromBuilder(global::System.Data.DataRowBuilder builder) {
                return new salesRow(builder);
            }
            
            /// <summary>
            /// Must agree with NewRowFromBuilder, because DataTable uses this type when it
            /// allocates arrays of its rows.
            /// </summary>
            protected override global::System.Type GetRowType() {
                return typeof(salesRow);
            }
            
            private void InitClass() {
                // Branch and Terminal are decimal rather than int, so FoxProOut's Field_Type sizes
                // them as N(width,decimals) instead of I; no column disallows DBNull, so any field
                // may be empty.
                this.columnFirst = new global::System.Data.DataColumn("First", typeof(bool), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnFirst);
                this.columnBranch = new global::System.Data.DataColumn("Branch", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnBranch);
                this.columnTerminal = new global::System.Data.DataColumn("Terminal", typeof(decimal), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnTerminal);
                this.columnDTFinal = new global::System.Data.DataColumn("DTFinal", typeof(global::System.DateTime), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnDTFinal);
                this.columnPLU = new global::System.Data.DataColumn("PLU", typeof(string), null, global::System.Data.MappingType.Element);
                base.Columns.Add(this.columnPLU);
            }
        }
        
        /// <summary>
        ///Represents strongly named DataRow class.
        ///</summary>
        public partial class salesRow : global::System.Data.DataRow {
            
            private salesDataTable tablesales;
            
            internal salesRow(global::System.Data.DataRowBuilder rb) : 
                    base(rb) {
                // The cast holds when the row is built through salesDataTable.NewRowFromBuilder
                // above.
                this.tablesales = ((salesDataTable)(this.Table));
            }
        }
    }
}
