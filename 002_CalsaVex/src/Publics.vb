''' <summary>
''' Holds the program-wide state that every form reads and writes directly, since a Module's public
''' members are shared with no instance: fixed-size arrays of products, count-order rows, bars,
''' location names and flags, and outlets, plus file paths and many single-value flags. The
''' structures are value types, so copying an array element into a variable gives an independent
''' copy, and edits must go through the element itself, as Restore does with Outlets(n).Outlet_Name.
''' The Restore form fills Outlets from slot 1 upward, sets selected_outlet_id to the chosen outlet,
''' and records a successful single-outlet restore in restoredOutletID.
''' </summary>
Module Publics

    Public filterBarcodes As Boolean = False

    Public Structure Bar_Data
        Dim Bar_Name As String
        Dim Num_Locations As Integer
    End Structure

    Public Structure Outlet_Data
        Dim Outlet_Name As String
        Dim Outlet_ID As Long
    End Structure

    Public Structure Typing_Data
        Dim Alpha As Boolean
        Dim Numeric As Boolean
        Dim Length As Integer
        Dim DecimalPoint As Boolean
        Dim Min_Value As Single
        Dim Max_Value As Single
    End Structure

    Public Structure product_data
        Dim Code As String              'ProductCode
        Dim Description As String       'Product Description
        Dim SizeDesc As String          'Description by which product is counted
        Dim SizeNumber As Integer       'Number of UOMs in product count
        Dim BinNumber As String
        Dim Vintage As Integer
        Dim UOM As Single           'UOM Value
        Dim Live As Boolean
        Dim Section As Integer
        Dim Subsection As Integer
        Dim OpenItems As Integer        'Opening Stock
        Dim OpenUnits As Integer        'Opening Stock
        Dim TransItems As Integer       'Items Transferred
        Dim TransUnits As Integer       'Units Transferred
        Dim CloseItems As Integer       'Closing Stock
        Dim CloseUnits As Integer       'Closing Stock
        Dim SellingPrice As Single      'Selling Price of product
        Dim Barcode1 As Long
        Dim Barcode2 As Long
        Dim Barcode3 As Long
        Dim Barcode4 As Long
        Dim Barcode5 As Long
        Dim Barcode6 As Long
        Dim MinWeight As Long
        Dim MaxWeight As Long
        Dim OpticWeight As Long
        Dim BCFactor1 As Single
        Dim BCFactor2 As Single
        Dim BCFactor3 As Single
        Dim BCFactor4 As Single
        Dim BCFactor5 As Single
        Dim BCFactor6 As Single
        Dim SizeCode As Integer

    End Structure

    Public Structure count_order_data
        Dim Code As String              'ProductCode
        Dim Description As String       'Product Description
        Dim BinNumber As String
        Dim SizeDesc As String
        Dim Loc_num As Integer
        Dim P_Index As Integer
        Dim Item As Integer
        Dim Items As Integer
        Dim Units As Integer
    End Structure

    ''' <summary>
    ''' Bounds in Visual Basic are inclusive upper bounds, so this array has 20001 slots (0 to
    ''' 20000), as does Count_Order below.
    ''' </summary>
    Public Products(20000) As product_data
    Public Count_Order(20000) As count_order_data
    Public Bars(30) As Bar_Data
    Public LocationNames(30, 100) As String
    ''' <summary>
    ''' The second bound here is 101, one more than LocationNames uses, and LocationCounts below
    ''' uses the same 101.
    ''' </summary>
    Public LocationPreviousCountApplied(30, 101) As Boolean
    ''' <summary>
    ''' Restore fills only slots 1 to 50 and never writes slot 0 or slot 51, because it caps its
    ''' list at 50 outlets.
    ''' </summary>
    Public Outlets(51) As Outlet_Data
    Public LocationCounts(30, 101) As Boolean

    Public allowancename(20) As String
    ''' <summary>
    ''' The first bound matches allowancename's 20 and the second matches the 30 used by Bars and
    ''' takingsvalue.
    ''' </summary>
    Public allowancevalue(20, 30) As Double
    Public takingsvalue(30) As Double

    Public outlet_dir As String

    Public Audit_Trail_File As String
    Public Tech_Audit_Trail_File As String
    Public Count_File As String
    Public Changes_File As String
    Public Config_File As String
    Public Temp_Config_File As String
    Public Backup_File As String
    Public Auth_File As String

    Public customername As String
    Public importing As Boolean

    Public prod_index As Integer
    Public num_products As Integer
    Public selected_prodcode As String
    Public Sections As ArrayList
    Public Subsections As ArrayList
    Public last_counted_product_index As Integer
    Public num_location_counts As Integer
    Public num_bars As Integer
    Public Bar_ID As Integer
    Public Bar_Name As String
    Public Typing As Typing_Data
    ''' <summary>
    ''' Restore sets this to 0 when its form loads and to the chosen outlet's ID before asking for
    ''' confirmation, so it holds a value even if the user then declines.
    ''' </summary>
    Public selected_outlet_id As Long
    Public outlet_name As String
    Public outlet_id As Long
    Public count_added As Boolean
    Public new_Items As Integer
    Public new_Units As Integer
    Public count_first_digit As String
    Public new_items_multiplier As Integer
    Public SettingUp As Boolean
    Public CountsMade As Boolean
    Public liveprods As Integer
    Public last_product_code As String
    Public last_product_description As String
    Public last_product_sizedesc As String
    Public last_item As Integer
    Public Location_ID As Integer
    Public Location_Name As String
    Public code_search As Boolean
    Public desc_search As Boolean
    Public bin_search As Boolean
    Public sect_search As Boolean
    Public count_order_search As Boolean
    Public sect_desc_search As Boolean
    Public search_prefix As String
    Public searching As Boolean
    Public search_screen_open As Boolean
    Public product_added As Boolean

    Public kb_entry As String
    Public keyboard_open As Boolean
    Public kb_init_text As String

    Public show_zerocount_warning As Boolean = True
    Public Uncounted_Products As Boolean
    Public Flag_Count As Integer
    Public Count_Since_Flag As Integer
    Public Last_Flag_Comment As String

    Public weightread As Integer
    Public weighing As Integer
    Public printing As Integer
    Public startpos As Integer

    Public scannerok As Boolean
    Public scanning As Boolean
    Public assigning_barcode As Integer
    Public searching_barcode As Integer

    Public money_file As String
    Public result_file As String
    Public flag_file As String
    Public view_file_option As Integer
    Public result_option As Integer
    Public print_option As Integer

    Public editlocnum As Integer
    Public import_cancelled As Boolean
    Public import_prod_selected As Boolean = False
    Public previous_import_outlet As String

    ''' <summary>
    ''' Starts at 30 characters.
    ''' </summary>
    Public kb_max_length As Integer = 30
    Public kb_escape As Boolean
    ''' <summary>
    ''' Starts at 1.0, so multiplying by it leaves a value unchanged.
    ''' </summary>
    Public bcfactor As Single = 1.0

    ''' <summary>
    ''' Stays 0 until Restore restores a single outlet successfully and stores that outlet's ID
    ''' here.
    ''' </summary>
    Public restoredOutletID As Long = 0
    ''' <summary>
    ''' With no As clause, this is declared as Object and holds the Boolean False.
    ''' </summary>
    Public reloadOutlet = False
    Public masterOutlet As Integer = 0

    Public textInputResult As String

End Module
