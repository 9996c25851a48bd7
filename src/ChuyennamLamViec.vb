' Installs a SQL Server stored procedure named sp_TruyenDuLieuNamDuocChon, which switches the
' database to another working year by copying that year's BK_ backup tables back into the live
' tables. The public entry passes the SQLDMO database to a private routine. That routine writes
' the whole T-SQL script to a temp file, closes the file, and hands the path and the database name
' to ThucthiSQLFile. The script only drops and recreates the procedure and never runs it. The data
' move happens later, when the procedure is called with the current year and the chosen year.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.IO
Imports GeneralObject

Module ChuyennamLamViec
#Region "Du lieu cac ban khac"
    ''' <summary>
    ''' Public entry point. It adds no logic of its own and delegates straight to the script writer,
    ''' so calling it again just reinstalls the same procedure definition.
    ''' </summary>
    Public Sub Thutuc_ChuyenNamLamViec(ByVal objDatabase As SQLDMO.Database)
        sp_TruyenDuLieunamDuocChon(objDatabase)
    End Sub
#End Region

#Region "Thu tuc thuc hien chuyen du lieu (sp_TruyenDuLieunamDuocChon)"
    ''' <summary>
    ''' Builds the procedure text line by line with WriteLine, so the order of the writes is the
    ''' order of statements in the procedure body. Each table block inside the procedure follows the
    ''' same outline: check that the backup table exists, empty the live table, copy the backup in,
    ''' and roll back and return on an error.
    ''' </summary>
    Private Sub sp_TruyenDuLieunamDuocChon(ByVal objDatabase As SQLDMO.Database)
        Try

            ' sTempFile and sOutPutFile are assigned here rather than declared locally, so they
            ' keep their values after this routine returns. Both are built by plain concatenation
            ' onto sTempPath, so that path must already end with a separator.
            sTempFile = sTempPath & "sp_TruyenDuLieunamDuocChon.sql"
            sOutPutFile = sTempPath & "sp_TruyenDuLieunamDuocChon_report.txt"

            ' A script left over from an earlier run is removed before a new one is created. The
            ' file on disk therefore holds only this run's text.
            If File.Exists(sTempFile) = True Then File.Delete(sTempFile)
            Dim write As StreamWriter = File.CreateText(sTempFile)
            With objDatabase
                ' Doubling any closing bracket keeps a database name such as a]b inside one
                ' bracketed identifier, [a]]b], so the USE statement targets the right database.
                write.WriteLine("use [" & objDatabase.Name.Replace("]", "]]") & "]")
                ' The existing procedure is dropped before it is created, so the script can be run
                ' again and again. The existence check and the DROP use different letter case for
                ' the name, which only matches under a case-insensitive collation.
                write.WriteLine("if exists(Select * from sysobjects where name='sp_TruyenDulieuNamduocChon')")
                write.WriteLine("drop proc sp_TruyenDuLieunamDuocChon")
                ' The batch separator is needed because CREATE PROC must be the first statement in
                ' its batch. Without it, the USE and DROP lines would make the CREATE fail.
                write.WriteLine("go")
                write.WriteLine("create proc sp_TruyenDuLieuNamDuocChon ")
                ' The procedure takes two years: the year the database is on now and the year to
                ' switch to. Only the chosen year is used to build the backup table names.
                write.WriteLine("@NamhienTai" & vbTab & "int,")
                write.WriteLine("@NamDuocChon " & vbTab & "int")
                write.WriteLine("as")
                write.WriteLine("begin")
                ' Every statement goes through @Sql and exec. Table names held in variables cannot
                ' be used directly in INSERT, DELETE or ALTER, so each statement must be built as
                ' a string first.
                write.WriteLine("declare @Sql" & vbTab & vbTab & vbTab & vbTab & "varchar(500)")
                write.WriteLine("declare @PS_ChungTu_DuocChon " & vbTab & vbTab & "varchar(40)")
                write.WriteLine("declare @PS_ChiTiet_DuocChon" & vbTab & vbTab & "varchar(40)")
                write.WriteLine("declare @PS_BangKeGTGT_DuocChon" & vbTab & vbTab & "varchar(40)")
                write.WriteLine("declare @TL_BangLuong_DuocChon" & vbTab & vbTab & "varchar(40)")
                write.WriteLine("declare @TL_ChamCong_DuocChon" & vbTab & vbTab & "    varchar(40)")
                write.WriteLine("declare @TL_TamUngLuong_DuocChon" & vbTab & vbTab & "varchar(40)")
                write.WriteLine("declare @DM_TaiKhoan_DuocChon" & vbTab & vbTab & "varchar(40)")
                write.WriteLine("declare @PS_KhauHao_DuocChon" & vbTab & vbTab & "varchar(40)")
                write.WriteLine("declare @PS_CongNoHoaDon_DuocChon" & vbTab & "varchar(40)")
                write.WriteLine("declare @PS_ThanhToanHoaDon_DuocChon" & vbTab & "varchar(40)")
                write.WriteLine("declare @PS_CongNoHoaDon_PhaiTra_DuocChon" & vbTab & "varchar(40)")
                write.WriteLine("declare @PS_ThanhToanHoaDon_PhaiTra_DuocChon" & vbTab & "varchar(40)")
                write.WriteLine("declare @Sys_KhoaSo_DuocChon" & vbTab & vbTab & "varchar(40)")
                write.WriteLine("declare @GT_GiaThanhVuViec_DuocChon" & vbTab & vbTab & "varchar(40)")
                write.WriteLine("declare @GT_GiaThanhSanPham_DuocChon" & vbTab & vbTab & "    varchar(40)")
                write.WriteLine("declare @TK_GiaVonTongHop_DuocChon" & vbTab & vbTab & "varchar(40)")
                write.WriteLine("declare @TK_GiaVonTheoKho_DuocChon" & vbTab & vbTab & "    varchar(40)")
                ' Each backup table name is a fixed prefix plus the chosen year. For @NamDuocChon
                ' = 2023, the first name becomes BK_PS_ChungTu_2023. The varchar(4) cast means the
                ' naming only fits years of four digits or fewer.
                write.WriteLine("set @PS_ChungTu_DuocChon='BK_PS_ChungTu_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @PS_ChiTiet_DuocChon='BK_PS_ChiTiet_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @PS_BangKeGTGT_DuocChon='BK_PS_BangKeGTGT_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @TL_BangLuong_DuocChon='BK_TL_BangLuong_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @TL_ChamCong_DuocChon='BK_TL_ChamCong_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @TL_TamUngLuong_DuocChon='BK_TL_TamUngLuong_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @DM_TaiKhoan_DuocChon='BK_DM_TaiKhoan_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @PS_KhauHao_DuocChon='BK_PS_KhauHao_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @PS_CongNoHoaDon_DuocChon='BK_PS_CongNoHoaDon_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @PS_ThanhToanHoaDon_DuocChon='BK_PS_ThanhToanHoaDon_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @PS_CongNoHoaDon_PhaiTra_DuocChon='BK_PS_CongNoHoaDon_PhaiTra_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @PS_ThanhToanHoaDon_PhaiTra_DuocChon='BK_PS_ThanhToanHoaDon_PhaiTra_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @Sys_KhoaSo_DuocChon='BK_Sys_KhoaSo_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @GT_GiaThanhSanPham_DuocChon='BK_GT_GiaThanhSanPham_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @GT_GiaThanhVuViec_DuocChon='BK_GT_GiaThanhVuViec_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @TK_GiaVonTongHop_DuocChon='BK_TK_GiaVonTongHop_' + cast(@NamDuocChon as varchar(4))")
                write.WriteLine("set @TK_GiaVonTheoKho_DuocChon='BK_TK_GiaVonTheoKho_' + cast(@NamDuocChon as varchar(4))")

                ' This guard compares NamLamviec with the current year as text. If no
                ' customer-info row carries that year, the procedure returns before any change or
                ' transaction.
                write.WriteLine("if not exists(Select * from Sys_ThongTinKhachhang where NamLamviec=cast(@NamHienTai as varchar(4))) ")
                write.WriteLine("Return")

                ' The chosen year's document-header backup is required. Without it the procedure
                ' exits here, still outside the transaction, so nothing has been altered. Every
                ' other backup table is optional and is checked separately below.
                write.WriteLine("if not exists(Select * from sysobjects where name=@PS_ChungTu_DuocChon) return")
                write.WriteLine("--lấy thông tin từ PS_ChungTu,ChiTiet (NamDuocChon) dua vao PS_ChungTu,PS_ChiTiet")
                ' Everything from here to the final commit runs in one transaction. Each failure
                ' branch rolls back and returns, so a failed switch should leave the live tables
                ' as they were.
                write.WriteLine("begin tran")

                ' Lock flags on every row of Sys_KhoaSo are cleared first. If the chosen year has
                ' a BK_Sys_KhoaSo table, the block near the end replaces these rows anyway. If it
                ' does not, the locks simply stay cleared.
                write.WriteLine("set @Sql='Update Sys_KhoaSo set KhoaSo=0'")
                write.WriteLine("exec(@Sql)")

                ' Debt-object IDs used in the backup headers but missing from DM_DoiTuongCongNo
                ' are added as bare rows carrying only the ID. Data copied back later then refers
                ' to catalog entries that exist. DISTINCT keeps one insert per ID.
                write.WriteLine("Set @Sql='Insert into DM_DoiTuongCongno(ID)  Select Distinct DoituongCongNoID from ' +  @PS_ChungTu_DuocChon + ' where DoiTuongCongNoID is not null and DoiTuongCongNoID not in (Select ID from DM_DoiTuongCongNo)'")
                write.WriteLine("exec(@Sql)")

                ' This step does the same for the debt-object IDs held on the backup detail lines.
                ' It reads the detail backup table, whose name was built with the same year
                ' suffix.
                write.WriteLine("Set @Sql='Insert into DM_DoiTuongCongno(ID)  Select Distinct DoituongCongNoID_ChiTiet from ' +  @PS_ChiTiet_DuocChon + ' where DoiTuongcongNoID_ChiTiet is not null and DoiTuongCongNoID_ChiTiet not in (Select ID from DM_DoiTuongCongNo)'")
                write.WriteLine("exec(@Sql)")

                ' Missing material IDs from the backup detail lines are added to DM_VatTu as
                ' ID-only rows, for the same referential reason.
                write.WriteLine("Set @Sql='Insert into DM_VatTu(ID)  Select Distinct VatTuID from ' +  @PS_ChiTiet_DuocChon + ' where VatTuID is not null and VatTuID not in (Select ID from DM_VatTu)'")
                write.WriteLine("exec(@Sql)")


                ' The live header table is fully replaced. SELECT * assumes the live and backup
                ' tables have the same columns in the same order. If a column is added to only one
                ' side, this insert fails.
                write.WriteLine("set @Sql='Delete from PS_ChungTu'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into PS_ChungTu Select * from ' +  @PS_ChungTu_DuocChon")
                write.WriteLine("exec(@Sql)")
                ' Only the insert just before this check can trip it, because @@ERROR is reset
                ' after every statement. A failed DELETE above it would not be caught here.
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")



                ' The chart of accounts is merged, not replaced. Accounts are keyed by Sohieu.
                ' Example: live has 111, 112 and 131, and the backup has 111, 131 and 331. Account
                ' 331 is inserted from the backup and 112 is deleted, while 111 and 131 keep their
                ' live column values.
                write.WriteLine("if exists(Select * from sysobjects where name=@DM_TaiKhoan_DuocChon)")
                write.WriteLine("begin")
                write.WriteLine("set @Sql='Insert into DM_TaiKhoan Select * from '+  @DM_TaiKhoan_DuocChon  + ' where Sohieu not in (Select SoHieu from DM_TaiKhoan)'")
                write.WriteLine("exec(@Sql)")
                ' @@ERROR holds only the last statement's error, so the insert is checked before the
                ' statements that follow it.
                write.WriteLine("if @@ERROR!=0 begin rollback tran Return End")
                ' Deleting accounts that are missing from the backup happens after the insert.
                ' Together the two steps leave the live Sohieu set equal to the backup's set.
                write.WriteLine("set @Sql='Delete from DM_TaiKhoan where Sohieu not in (Select SoHieu from ' + @DM_TaiKhoan_DuocChon + ')'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran ")
                write.WriteLine("       Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' The detail lines carry an identity column STT, which blocks a plain SELECT *
                ' copy. The block therefore removes STT on both sides, copies the rows, and then
                ' adds STT back to both.
                write.WriteLine("if exists(Select * from sysobjects where name=@PS_ChiTiet_DuocChon)")
                write.WriteLine("            begin")
                ' PS_ChiTiet is emptied first, so only the chosen year's rows stand in it.
                write.WriteLine("set @Sql='Delete from PS_Chitiet'")
                write.WriteLine("exec(@Sql)")
                ' The primary key depends on STT, so it must be dropped before the column itself
                ' can be dropped.
                write.WriteLine("set @Sql='ALTER TABLE PS_Chitiet drop constraint PK_PS_ChiTiet'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE PS_Chitiet drop column STT'")
                write.WriteLine("exec(@Sql)")
                ' STT is also dropped from the backup table. This makes the column count and order
                ' match the live table for the SELECT * insert below.
                write.WriteLine("set @Sql='ALTER TABLE ' +  @PS_ChiTiet_DuocChon + ' drop column STT'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into PS_Chitiet select * from '+  @PS_ChiTiet_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 begin rollback tran Return End")
                ' Re-adding STT as an identity column numbers the copied rows afresh from 1 and
                ' restores the named primary key. Earlier STT values from the backup are not kept.
                write.WriteLine("set @Sql='alter table PS_Chitiet add STT  bigint IDENTITY Constraint PK_PS_ChiTiet Primary key'")
                write.WriteLine("exec(@Sql)")
                ' The backup table gets STT back as well, at the end of its column list and
                ' without a key. Its layout then matches the live table again for the next switch.
                write.WriteLine("set @Sql='alter table ' + @PS_Chitiet_DuocChon + ' add STT  bigint IDENTITY'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' The VAT invoice list follows the same sequence as the detail lines, with STT
                ' under the constraint PK_PS_BangKeHoaDon. The backup table's STT is renumbered
                ' too.
                write.WriteLine("if exists(Select * from sysobjects where name=@PS_BangKeGTGT_DuocChon)")
                write.WriteLine("begin")
                ' Same delete, drop, insert and re-add pattern as PS_ChiTiet, keyed on STT and the
                ' PK_PS_BangKeHoaDon constraint. Both sides get new numbering.
                write.WriteLine("set @Sql='Delete from PS_BangKeGTGT'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE PS_BangKeGTGT drop constraint PK_PS_BangKeHoaDon'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE PS_BangKeGTGT drop column STT'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @sql='ALTER TABLE ' + @PS_BangKeGTGT_DuocChon + ' drop column STT'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into PS_BangKeGTGT select * from '+  @PS_BangKeGTGT_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 begin rollback tran Return End")
                write.WriteLine("set @Sql='alter table PS_BangKeGTGT add STT  bigint IDENTITY Constraint PK_PS_BangKeHoaDon Primary key'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='alter table ' + @PS_BangKeGTGT_DuocChon + ' add STT  bigint IDENTITY'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' Tables without an identity column to rebuild are emptied with TRUNCATE and
                ' refilled with a straight SELECT * copy. In SQL Server, TRUNCATE inside the open
                ' transaction is undone by the rollback branches.
                write.WriteLine("if exists(Select * from sysobjects where name=@TL_BangLuong_DuocChon)")
                write.WriteLine("begin")
                write.WriteLine("set @Sql='Truncate Table TL_BangLuong'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into TL_BangLuong Select * from ' +  @TL_BangLuong_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' Timekeeping rows use the drop-and-re-add sequence on an identity column named ID
                ' with key PK_TL_ChamCong. The same naming applies to the backup table.
                write.WriteLine("if exists(Select * from sysobjects where name=@TL_ChamCong_DuocChon)")
                write.WriteLine("            begin")
                write.WriteLine("set @Sql='Delete from TL_ChamCong'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE TL_ChamCong drop constraint PK_TL_ChamCong'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE TL_ChamCong drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE ' +  @TL_ChamCong_DuocChon + ' drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into TL_ChamCong select * from '+  @TL_ChamCong_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 begin rollback tran Return End")
                write.WriteLine("set @Sql='alter table TL_ChamCong add ID  bigint IDENTITY Constraint PK_TL_ChamCong Primary key'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='alter table ' + @TL_ChamCong_DuocChon + ' add ID  bigint IDENTITY'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' Salary advances are replaced wholesale from the backup. This is the same
                ' truncate-then-copy shape as the payroll block.
                write.WriteLine("if exists(Select * from sysobjects where name=@TL_TamUngLuong_DuocChon)")
                write.WriteLine("begin")
                write.WriteLine("set @Sql='Truncate Table TL_TamUngLuong'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into TL_TamUngLuong Select * from ' +  @TL_TamUngLuong_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' Depreciation entries are replaced wholesale from the chosen year's backup when
                ' that backup exists.
                write.WriteLine("if exists(Select * from sysobjects where name=@PS_KhauHao_DuocChon)")
                write.WriteLine("begin")
                write.WriteLine("set @Sql='Truncate Table PS_KhauHao'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into PS_KhauHao Select * from ' +  @PS_KhauHao_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' Invoice receivables rebuild their ID identity column like the detail lines, but
                ' no constraint is dropped first. The re-added ID carries no primary key on either
                ' table.
                write.WriteLine("if exists(Select * from sysobjects where name=@PS_CongNoHoaDon_DuocChon)")
                write.WriteLine("begin")
                write.WriteLine("set @Sql='Delete from PS_CongNoHoaDon'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE PS_CongNoHoaDon drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE ' +  @PS_CongNoHoaDon_DuocChon + ' drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into PS_CongNoHoaDon Select * from ' +  @PS_CongNoHoaDon_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 begin rollback tran Return End")
                write.WriteLine("set @Sql='alter table PS_CongNoHoaDon add ID  bigint IDENTITY'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='alter table ' + @PS_CongNoHoaDon_DuocChon + ' add ID  bigint IDENTITY'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran ")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' Invoice payments are emptied with TRUNCATE and copied back unchanged. The live
                ' table is only touched if the backup exists.
                write.WriteLine("if exists(Select * from sysobjects where name=@PS_ThanhToanHoaDon_DuocChon)")
                write.WriteLine("begin")
                write.WriteLine("set @Sql='Truncate Table PS_ThanhToanHoaDon'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into PS_ThanhToanHoaDon Select * from ' +  @PS_ThanhToanHoaDon_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' The payables counterpart repeats the receivables sequence: drop ID on both
                ' sides, copy, then re-add ID as an identity without a key.
                write.WriteLine("if exists(Select * from sysobjects where name=@PS_CongNoHoaDon_PhaiTra_DuocChon)")
                write.WriteLine("begin")
                write.WriteLine("set @Sql='Delete from PS_CongNoHoaDon_PhaiTra'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE PS_CongNoHoaDon_PhaiTra drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE ' +  @PS_CongNoHoaDon_PhaiTra_DuocChon + ' drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into PS_CongNoHoaDon_PhaiTra Select * from ' +  @PS_CongNoHoaDon_PhaiTra_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 begin rollback tran Return End")
                write.WriteLine("set @Sql='alter table PS_CongNoHoaDon_PhaiTra add ID  bigint IDENTITY'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='alter table ' + @PS_CongNoHoaDon_PhaiTra_DuocChon + ' add ID  bigint IDENTITY'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran ")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' Payable invoice payments are replaced wholesale from the backup, like their
                ' receivable counterpart.
                write.WriteLine("if exists(Select * from sysobjects where name=@PS_ThanhToanHoaDon_PhaiTra_DuocChon)")
                write.WriteLine("begin")
                write.WriteLine("set @Sql='Truncate Table PS_ThanhToanHoaDon_PhaiTra'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into PS_ThanhToanHoaDon_PhaiTra Select * from ' +  @PS_ThanhToanHoaDon_PhaiTra_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' Job costing rows rebuild ID with the key PK_GT_GiaThanhVuViec. As in the other
                ' identity blocks, both the live and the backup table end with fresh ID numbers.
                write.WriteLine("if exists(Select * from sysobjects where name=@GT_GiaThanhVuViec_DuocChon)")
                write.WriteLine("            begin")
                write.WriteLine("set @Sql='Delete from GT_GiaThanhVuViec'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE GT_GiaThanhVuViec drop constraint PK_GT_GiaThanhVuViec'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE GT_GiaThanhVuViec drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE ' +  @GT_GiaThanhVuViec_DuocChon + ' drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into GT_GiaThanhVuViec select * from '+  @GT_GiaThanhVuViec_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 begin rollback tran Return End")
                write.WriteLine("set @Sql='alter table GT_GiaThanhVuViec add ID  bigint IDENTITY Constraint PK_GT_GiaThanhVuViec Primary key'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='alter table ' + @GT_GiaThanhVuViec_DuocChon + ' add ID  bigint IDENTITY'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' Product costing follows the same sequence, with the key PK_GT_GiaThanhSanPham.
                write.WriteLine("if exists(Select * from sysobjects where name=@GT_GiaThanhSanPham_DuocChon)")
                write.WriteLine("            begin")
                write.WriteLine("set @Sql='Delete from GT_GiaThanhSanPham'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE GT_GiaThanhSanPham drop constraint PK_GT_GiaThanhSanPham'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE GT_GiaThanhSanPham drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE ' +  @GT_GiaThanhSanPham_DuocChon + ' drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into GT_GiaThanhSanPham select * from '+  @GT_GiaThanhSanPham_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 begin rollback tran Return End")
                write.WriteLine("set @Sql='alter table GT_GiaThanhSanPham add ID  bigint IDENTITY Constraint PK_GT_GiaThanhSanPham Primary key'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='alter table ' + @GT_GiaThanhSanPham_DuocChon + ' add ID  bigint IDENTITY'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' The summary cost-of-goods table follows the same sequence. Its name and key are
                ' written with mixed letter case, which matches the declared variable only under a
                ' case-insensitive collation.
                write.WriteLine("if exists(Select * from sysobjects where name=@TK_GiaVonTonghop_DuocChon)")
                write.WriteLine("            begin")
                write.WriteLine("set @Sql='Delete from TK_GiaVonTonghop'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE TK_GiaVonTonghop drop constraint PK_TK_GiaVonTonghop'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE TK_GiaVonTonghop drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE ' +  @TK_GiaVonTonghop_DuocChon + ' drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into TK_GiaVonTonghop select * from '+  @TK_GiaVonTonghop_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 begin rollback tran Return End")
                write.WriteLine("set @Sql='alter table TK_GiaVonTonghop add ID  bigint IDENTITY Constraint PK_TK_GiaVonTonghop Primary key'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='alter table ' + @TK_GiaVonTonghop_DuocChon + ' add ID  bigint IDENTITY'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' The per-warehouse cost-of-goods table rebuilds its ID identity and the key
                ' PK_TK_GiaVonTheokho in the same way.
                write.WriteLine("if exists(Select * from sysobjects where name=@TK_GiaVonTheokho_DuocChon)")
                write.WriteLine("            begin")
                write.WriteLine("set @Sql='Delete from TK_GiaVonTheokho'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE TK_GiaVonTheokho drop constraint PK_TK_GiaVonTheokho'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE TK_GiaVonTheokho drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='ALTER TABLE ' +  @TK_GiaVonTheokho_DuocChon + ' drop column ID'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into TK_GiaVonTheokho select * from '+  @TK_GiaVonTheokho_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 begin rollback tran Return End")
                write.WriteLine("set @Sql='alter table TK_GiaVonTheokho add ID  bigint IDENTITY Constraint PK_TK_GiaVonTheokho Primary key'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='alter table ' + @TK_GiaVonTheokho_DuocChon + ' add ID  bigint IDENTITY'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")

                ' Period locks are restored from the backup last. This overrides the blanket
                ' unlock done at the start of the transaction.
                write.WriteLine("if exists(Select * from sysobjects where name=@Sys_KhoaSo_DuocChon)")
                write.WriteLine("begin")
                write.WriteLine("set @Sql='Delete from Sys_KhoaSo'")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("set @Sql='Insert into Sys_KhoaSo Select * from ' +  @Sys_KhoaSo_DuocChon")
                write.WriteLine("exec(@Sql)")
                write.WriteLine("if @@ERROR!=0 ")
                write.WriteLine("begin")
                write.WriteLine("rollback tran ")
                write.WriteLine("Return")
                write.WriteLine("End")
                write.WriteLine("End")
                ' The working year is set on every row of Sys_ThongTinKhachhang, since there is no
                ' WHERE clause. The next run's guard then matches against this new year.
                write.WriteLine("update Sys_ThongTinKhachhang set NamlamViec=@NamDuocChon")
                ' The commit happens only when this last update succeeds. Any earlier error that
                ' was checked has already rolled back and returned.
                write.WriteLine("if @@ERROR!=0 rollback tran else commit tran ")
                write.WriteLine("End")
                ' This second GO ends the CREATE PROC batch, so the procedure body stops at the
                ' End line above.
                write.WriteLine("GO")
            End With

            ' The writer is flushed and closed before the file is executed. This ensures the whole
            ' script is on disk and the file is no longer held open by this process.
            write.Flush()
            write.Close()

            ' The script path and the database name are handed on together, so the script runs
            ' against the same database the USE line names.
            ThucthiSQLFile(sTempFile, objDatabase.Name)
        Catch ex As Exception
            ' Any exception from writing the file or running the script is only shown in a message
            ' box and not rethrown. Callers of Thutuc_ChuyenNamLamViec therefore return normally
            ' either way.
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region
End Module
