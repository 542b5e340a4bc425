''' <summary>
''' Holds the program-wide state that the other modules share: file paths, the outlet, bar and
''' location tables, the loaded product array with its count, and many single flags and settings.
''' The array sizes here set limits elsewhere, such as the 20000-record cap in read_Products_File
''' matching the upper bound of Products.
''' </summary>
Module Publics

    ''' <summary>
    ''' Placed between "\food" and the file name when product file paths are built.
    ''' </summary>
    Public outlet_dir As String

    Public Audit_Trail_File, Tech_Audit_Trail_File As String
    Public Products_File, Count_File, Changes_File As String
    Public Config_File, Temp_Config_File, Backup_File, Auth_File As String
    Public customername As String
    Public masterOutlet As Integer = 0

    Structure Bar_Data
        Public Bar_Name As String
        Public Num_Locations As Integer
    End Structure
    ''' <summary>
    ''' VB array bounds are upper indices, so Bars has 31 entries, 0 to 30; the product writers
    ''' index it directly with a bar number.
    ''' </summary>
    Public Bars(30) As Bar_Data
    Public LocationNames(30, 100) As String
    Public LocationCounts(101) As Boolean
    Public allowancename(20) As String
    Public allowancevalue(20, 30) As Double
    Public takingsvalue(30) As Double
    Public show_zerocount_warning As Boolean = True
    Public import_prod_selected As Boolean = False
    Public bcfactor As Single = 1

    ''' <summary>
    ''' Fields follow the order of a product line, except CloseItems and CloseUnits, which are not
    ''' stored and are reset to 0 on load; each Barcode is written just before its BCFactor.
    ''' </summary>
    Structure product_data
        Public Code As String
        Public Description As String
        Public SizeDesc As String
        Public SizeNumber As Integer
        Public Live As Boolean
        Public Section As Integer
        Public Cost As Single
        Public OpenItems As Integer
        Public OpenUnits As Integer
        Public CloseItems As Integer
        Public CloseUnits As Integer
        Public Barcode1, Barcode2, Barcode3, Barcode4, Barcode5, Barcode6 As Long
        Public BCFactor1, BCFactor2, BCFactor3, BCFactor4, BCFactor5, BCFactor6 As Single
        Public SizeCode As Integer
    End Structure
    Structure Typing_Data
        Public Alpha, Numeric As Boolean
        Public Length As Integer
        Public DecimalPoint As Boolean
        Public Min_Value, Max_Value As Single
    End Structure
    Public Typing As Typing_Data
    Public selected_outlet_id As Long
    Public outlet_name As String
    Public outlet_id As Long
    Public Structure Outlet_Data
        Public Outlet_Name As String
        Public Outlet_ID As Long
    End Structure
    Public Outlets(30) As Outlet_Data
    Public count_added As Boolean
    Public new_Items, new_Units As Integer
    Public count_first_digit As String
    Public new_items_multiplier As Integer
    ''' <summary>
    ''' Products are stored from index 1, so index 0 stays unused and 20000 records fit.
    ''' </summary>
    Public Products(20000) As product_data
    Public prod_index As Integer
    ''' <summary>
    ''' Number of valid entries in Products, counted from index 1.
    ''' </summary>
    Public num_products As Integer
    Public selected_prodcode As String
    Public Sections As ArrayList
    Public num_bars As Integer
    Public Bar_ID As Integer
    Public Bar_Name As String
    Public SettingUp, public_busy, CountsMade As Boolean
    Public liveprods As Integer
    Public last_product_code, _
    last_product_description, _
    last_product_sizedesc As String
    Public last_item As Integer
    Public Location_ID As Integer
    Public Location_Name As String
    Public code_search, desc_search, sect_search, sect_desc_search As Boolean
    Public search_prefix As String
    Public searching As Boolean
    Public kb_entry As String
    Public keyboard_open As Boolean
    Public kb_init_text As String = Nothing
    Public textInputResult As String
    Public Uncounted_Products As Boolean
    Public Flag_Count, Count_Since_Flag As Integer
    Public Last_Flag_Comment As String
    Public weightread, weighing As Integer
    Public money_file As String
    Public result_file As String
    Public flag_file As String
    Public view_file_option As Integer
    Public printing As Integer
    Public print_option As Integer
    Public result_option As Integer
    ''' <summary>
    ''' Assigning Nothing to a Long gives 0.
    ''' </summary>
    Public restoredOutletID As Long = Nothing
    Public importing As Boolean
    Public product_added As Boolean
    ''' <summary>
    ''' Shared parsing position for get_parameter; callers reset it to 1 before each new line.
    ''' </summary>
    Public startpos As Integer
    Public editlocnum As Integer
    Public import_cancelled As Boolean
    Public assigning_barcode As Integer
    Public kb_max_length As Integer = 30
    Public reloadOutlet = False
    Public previous_import_outlet As String
    Public filterBarcodes As Boolean = False
    Public kb_escape As Boolean
End Module
