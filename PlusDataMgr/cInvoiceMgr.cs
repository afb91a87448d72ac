/*
 * Reads and writes invoice data mostly through Npgsql stored procedure calls, plus one plain SQL
 * function call and one LINQ query through the PlusJurDB context. SaveInvoice is the main write
 * path. It opens a connection and begins a transaction, then saves the header. Only when the
 * header comes back with a positive ID does it pass the same connection and transaction to
 * SaveTax, SaveDetail, SavePayment and SaveAdjustment, and then it writes a snapshot and commits.
 * SaveContractorInvoice follows the same header-then-lines pattern for contractor invoices.
 * Result-set readers map each row through a Populate or Map helper that turns NULL columns into
 * cNull defaults, -1 or the data row's own defaults, while the other readers take their values
 * from output parameters; the class keeps no state of its own between calls.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Npgsql;
using NpgsqlTypes;
using System.Linq;
using PlusDataTransfer;
using PlusDataMgr.PlusJurContext;
using PAMDataTransfer;
using PlusCommon;
using System.Data.Linq;

using PlusDomain;

namespace PlusDataMgr
{
    /// <summary>
    /// Declares no fields of its own, so an instance carries only what the cDataMgrBase constructor
    /// stores. Every method here obtains connections through the base class helpers
    /// GetConnectionJur, GetConnectionBase or GetConnectionStringAs.
    /// </summary>
    public class cInvoiceMgr : cDataMgrBase
    {

        /// <summary>
        /// Passes the configuration object and the connection string straight to the base class and
        /// does nothing else.
        /// </summary>
        public cInvoiceMgr(cConfigInfo oConfigInfo, string sConnectionStringJur) : base(oConfigInfo, sConnectionStringJur) { }

        /// <summary>
        /// Saves an invoice header and its tax, detail, payment and adjustment rows in one
        /// transaction, then records one snapshot. It returns the saved InvoiceID, or 0 when the
        /// header save yields no positive ID. In that case nothing is committed, and disposing the
        /// uncommitted transaction rolls it back.
        /// </summary>
        public virtual int SaveInvoice(cInvoiceDR oInvoice, List<cInvoiceTaxDR> oTax, cInvoiceDetailCollection oDetailCol, cPaymentCollection oPaymentCol, cAdjustmentCollection oAdjustmentCol, WebUserID AuditID, bool bAutoCreateAppointment, bool bVoidingInvoiceNew = false)
        {
            // This stays 0 unless the commit below is reached, so the caller gets 0 back whenever
            // the header save did not produce a positive ID.
            int iInvoiceID = 0;
            // GetConnectionJur is used here with BeginTransaction and no Open call, so the
            // returned connection must already be open.
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                // The transaction is begun before any command is built, because the header, the
                // four child saves and the snapshot all have to share it to be rolled back as one
                // unit.
                using (NpgsqlTransaction oTrans = oConn.BeginTransaction())
                {
                    // The try covers every step from the header save through the commit, so any
                    // exception from the procedures below reaches the single rollback in the
                    // catch.
                    try
                    {

                        #region Create Invoice
                        // A fresh command is built for the header and disposed at the end of this
                        // block. Its output ID is copied onto oInvoice before the block ends,
                        // because the command is gone afterwards.
                        using (NpgsqlCommand oCmd = new NpgsqlCommand()) // The parent 
                        {
                            oCmd.CommandType = CommandType.StoredProcedure;
                            oCmd.CommandText = "usp_Invoice_Save";
                            oCmd.Connection = oConn;
                            // The command must carry oTrans; a command on this connection without
                            // it would not take part in the rollback below.
                            oCmd.Transaction = oTrans;

                            // InputOutput lets the procedure read an existing ID and hand back the
                            // ID it used. The value read back after execution is what the child
                            // rows are tied to.
                            oCmd.Parameters.Add("@InvoiceID", NpgsqlDbType.Integer);
                            oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.InputOutput;
                            // The invoice's current InvoiceID is sent in through cNull.ToDB. After
                            // execution, whatever the procedure leaves in this parameter replaces
                            // it on oInvoice.
                            oCmd.Parameters["@InvoiceID"].Value = cNull.ToDB(oInvoice.InvoiceID);

                            oCmd.Parameters.Add("@AppointmentID", NpgsqlDbType.Integer);
                            oCmd.Parameters["@AppointmentID"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@AppointmentID"].Value = cNull.ToDB(oInvoice.AppointmentID);

                            oCmd.Parameters.Add("@InvoiceDate", NpgsqlDbType.Timestamp);
                            oCmd.Parameters["@InvoiceDate"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@InvoiceDate"].Value = cNull.ToDB(oInvoice.InvoiceDate);

                            // InvoiceNumber is sent as Bigint, while GetNextInvoiceNumber reads
                            // its output as Integer. The history and list readers read it back
                            // with ToSysInt64.
                            oCmd.Parameters.Add("@InvoiceNumber", NpgsqlDbType.Bigint);
                            oCmd.Parameters["@InvoiceNumber"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@InvoiceNumber"].Value = cNull.ToDB(oInvoice.InvoiceNumber);

                            // The four amount fields and PrevBal below are all sent as Numeric
                            // through cNull.ToDB, unlike the detail and payment amounts, which are
                            // sent without that conversion.
                            oCmd.Parameters.Add("@InvoiceAmt", NpgsqlDbType.Numeric);
                            oCmd.Parameters["@InvoiceAmt"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@InvoiceAmt"].Value = cNull.ToDB(oInvoice.InvoiceAmt);

                            oCmd.Parameters.Add("@NonTaxAmt", NpgsqlDbType.Numeric);
                            oCmd.Parameters["@NonTaxAmt"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@NonTaxAmt"].Value = cNull.ToDB(oInvoice.NonTaxAmt);

                            oCmd.Parameters.Add("@TaxableAmt", NpgsqlDbType.Numeric);
                            oCmd.Parameters["@TaxableAmt"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@TaxableAmt"].Value = cNull.ToDB(oInvoice.TaxableAmt);

                            oCmd.Parameters.Add("@TotalTax", NpgsqlDbType.Numeric);
                            oCmd.Parameters["@TotalTax"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@TotalTax"].Value = cNull.ToDB(oInvoice.TotalTax);

                            oCmd.Parameters.Add("@SecTax", NpgsqlDbType.Numeric);
                            oCmd.Parameters["@SecTax"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@SecTax"].Value = cNull.ToDB(oInvoice.SecTax);

                            oCmd.Parameters.Add("@PrevBal", NpgsqlDbType.Numeric);
                            oCmd.Parameters["@PrevBal"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@PrevBal"].Value = cNull.ToDB(oInvoice.PrevBal);

                            oCmd.Parameters.Add("@PaidToDT", NpgsqlDbType.Timestamp);
                            oCmd.Parameters["@PaidToDT"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@PaidToDT"].Value = cNull.ToDB(oInvoice.PaidToDT);

                            oCmd.Parameters.Add("@Note", NpgsqlDbType.Varchar);
                            oCmd.Parameters["@Note"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@Note"].Value = cNull.ToDB(oInvoice.Note);

                            // Void is sent as a Boolean here and read back as a bool by the
                            // location list.
                            oCmd.Parameters.Add("@Void", NpgsqlDbType.Boolean);
                            oCmd.Parameters["@Void"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@Void"].Value = cNull.ToDB(oInvoice.Void);

                            oCmd.Parameters.Add("@LocationID", NpgsqlDbType.Integer);
                            oCmd.Parameters["@LocationID"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@LocationID"].Value = cNull.ToDB(oInvoice.LocationID);

                            oCmd.Parameters.Add("@ServiceID", NpgsqlDbType.Integer);
                            oCmd.Parameters["@ServiceID"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@ServiceID"].Value = cNull.ToDB(oInvoice.ServiceID);

                            // VehicleID and ClientID are Bigint, matching the long arguments used
                            // for these IDs everywhere else in this class.
                            oCmd.Parameters.Add("@VehicleID", NpgsqlDbType.Bigint);
                            oCmd.Parameters["@VehicleID"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@VehicleID"].Value = cNull.ToDB(oInvoice.VehicleID);

                            oCmd.Parameters.Add("@ClientID", NpgsqlDbType.Bigint);
                            oCmd.Parameters["@ClientID"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@ClientID"].Value = cNull.ToDB(oInvoice.ClientID);

                            oCmd.Parameters.Add("@Odometer", NpgsqlDbType.Integer);
                            oCmd.Parameters["@Odometer"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@Odometer"].Value = cNull.ToDB(oInvoice.Odometer);

                            oCmd.Parameters.Add("@DaysSold", NpgsqlDbType.Integer);
                            oCmd.Parameters["@DaysSold"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@DaysSold"].Value = cNull.ToDB(oInvoice.DaysSold);

                            // The @OfflineSave parameter takes the bAutoCreateAppointment flag,
                            // not a value from oInvoice.
                            oCmd.Parameters.AddWithValue("@OfflineSave", bAutoCreateAppointment);
                            // AddWithValue infers the parameter type from the CLR bool, so no
                            // NpgsqlDbType is given for this flag.
                            oCmd.Parameters["@OfflineSave"].Direction = ParameterDirection.Input;

                            //Audit fileds
                            oCmd.Parameters.AddWithValue("@AuditID", Convert.ToInt32(AuditID));
                            // The same AuditID is later handed unchanged to every child save, so
                            // header and child rows share one audit value.
                            oCmd.Parameters["@AuditID"].Direction = ParameterDirection.Input;

                            // The output value of @InvoiceID is only available after this call
                            // returns. An exception here skips everything below and goes straight
                            // to the rollback.
                            oCmd.ExecuteNonQuery();

                            // A NULL or unreadable output becomes -1, which fails the > 0 check
                            // below and skips every child save and the commit.
                            oInvoice.InvoiceID = cNull.ToSysInt32(oCmd.Parameters["@InvoiceID"].Value, -1);

                        }//using (NpgsqlCommand oCmd = new NpgsqlCommand()) // The parent
                        #endregion Create Invoice

                        // Child rows need the parent's ID, so they can only be written after the
                        // header save returns one.
                        if (oInvoice.InvoiceID > 0)
                        {
                            // The four child saves share this connection and transaction, so an
                            // exception in any of them rolls back the header too. Their returned
                            // collections carry the IDs assigned by the database.
                            oTax = this.SaveTax(oConn, oTrans, oTax, oInvoice.InvoiceID, AuditID);
                            // Tax rows are saved first, then detail lines, payments and
                            // adjustments, each tied to the same InvoiceID. If one throws part way
                            // through, the IDs already written onto items in memory keep their
                            // values even though the rollback removes the rows.
                            oDetailCol = this.SaveDetail(oConn, oTrans, oDetailCol, oInvoice.InvoiceID, AuditID);
                            oPaymentCol = this.SavePayment(oConn, oTrans, oPaymentCol, oInvoice.InvoiceID, AuditID);
                            oAdjustmentCol = this.SaveAdjustment(oConn, oTrans, oAdjustmentCol, oInvoice.InvoiceID, AuditID);
                            // The vehicle-based snapshot is used unless this is a new voiding
                            // invoice with no positive VehicleID. In that case the client-based
                            // procedure below is used instead.
                            if (!bVoidingInvoiceNew || oInvoice.VehicleID > 0)
                            {
                                // This command also joins oTrans, so a failure here is not
                                // swallowed. It reaches the outer catch and rolls back the header
                                // and all child rows.
                                using (NpgsqlCommand oCmd = new NpgsqlCommand()) // Sql and server snap shot
                                {
                                    oCmd.CommandType = CommandType.StoredProcedure;
                                    oCmd.CommandText = "usp_Invoice_MakeSnapshot";
                                    oCmd.Connection = oConn;
                                    // oTrans comes from BeginTransaction above, so on this path
                                    // the snapshot always runs inside the same transaction as the
                                    // invoice rows.
                                    if (oTrans != null)
                                    {
                                        oCmd.Transaction = oTrans;
                                    }

                                    // The positive ID returned by the header save is the key the
                                    // snapshot procedure receives.
                                    oCmd.Parameters.AddWithValue("@InvoiceID", oInvoice.InvoiceID);
                                    oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.Input;

                                    // Revision is always sent as 1 from this class.
                                    oCmd.Parameters.AddWithValue("@Revision", 1);
                                    oCmd.Parameters["@Revision"].Direction = ParameterDirection.Input;

                                    // The database procedure receives at most 8 characters for
                                    // @SerialNum, because the parameter is declared as Char(8).
                                    oCmd.Parameters.Add("@SerialNum", NpgsqlDbType.Char, 8); // Device serial number
                                    oCmd.Parameters["@SerialNum"].Direction = ParameterDirection.Input;
                                    oCmd.Parameters["@SerialNum"].Value = cNull.ToDB(oInvoice.SerialNumber);

                                    oCmd.Parameters.Add("@VehicleID", NpgsqlDbType.Bigint);
                                    oCmd.Parameters["@VehicleID"].Direction = ParameterDirection.Input;
                                    oCmd.Parameters["@VehicleID"].Value = cNull.ToDB(oInvoice.VehicleID);

                                    oCmd.Parameters.Add("@NextServiceDate", NpgsqlDbType.Timestamp);
                                    oCmd.Parameters["@NextServiceDate"].Direction = ParameterDirection.Input;
                                    // NextServiceDate comes from the invoice object and is
                                    // converted through cNull.ToDB like the header fields.
                                    oCmd.Parameters["@NextServiceDate"].Value = cNull.ToDB(oInvoice.NextServiceDate);

                                    // Any exception here propagates to the outer catch, unlike the
                                    // client-based branch below.
                                    oCmd.ExecuteNonQuery();
                                }
                            }
                            else
                            {
                                // Any exception from the client-based snapshot is caught and
                                // dropped here. The commit below is still attempted, and the outer
                                // catch never sees this failure.
                                try//Save snapshot in MMU if invoice is INCOMPLETE
                                {
                                    // This branch sends ClientID in place of VehicleID. The
                                    // Revision, SerialNum and NextServiceDate values are the same
                                    // ones the vehicle branch would have sent.
                                    using (NpgsqlCommand oCmd = new NpgsqlCommand())
                                    {
                                        oCmd.CommandType = CommandType.StoredProcedure;
                                        oCmd.CommandText = "usp_MMU_Invoice_MakeSnapshot";
                                        oCmd.Connection = oConn;
                                        if (oTrans != null)
                                        {
                                            // The client-based snapshot also joins oTrans. If it
                                            // fails after partial work, that work is still part of
                                            // what the commit below keeps.
                                            oCmd.Transaction = oTrans;
                                        }

                                        oCmd.Parameters.AddWithValue("@InvoiceID", oInvoice.InvoiceID);
                                        oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.Input;

                                        oCmd.Parameters.AddWithValue("@Revision", 1);
                                        oCmd.Parameters["@Revision"].Direction = ParameterDirection.Input;

                                        oCmd.Parameters.Add("@SerialNum", NpgsqlDbType.Char, 8); // Device serial number
                                        oCmd.Parameters["@SerialNum"].Direction = ParameterDirection.Input;
                                        oCmd.Parameters["@SerialNum"].Value = cNull.ToDB(oInvoice.SerialNumber);

                                        oCmd.Parameters.Add("@ClientID", NpgsqlDbType.Bigint);
                                        oCmd.Parameters["@ClientID"].Direction = ParameterDirection.Input;
                                        oCmd.Parameters["@ClientID"].Value = cNull.ToDB(oInvoice.ClientID);

                                        oCmd.Parameters.Add("@NextServiceDate", NpgsqlDbType.Timestamp);
                                        oCmd.Parameters["@NextServiceDate"].Direction = ParameterDirection.Input;
                                        oCmd.Parameters["@NextServiceDate"].Value = cNull.ToDB(oInvoice.NextServiceDate);

                                        // The invoice header and child rows written above are not
                                        // affected by a failure of this call, because the
                                        // exception never leaves the inner try.
                                        oCmd.ExecuteNonQuery();
                                    }
                                }
                                catch (Exception ex)
                                {
                                }
                            }

                            // The commit comes only after the snapshot step, so the invoice and
                            // its rows become visible together.
                            if (oTrans != null)
                                oTrans.Commit();

                            // This is set only after Commit returns, so a nonzero result means the
                            // commit call completed without throwing.
                            iInvoiceID = oInvoice.InvoiceID;
                        }//Invoice insert
                    }
                    catch (Exception exc)
                    {
                        // The rollback undoes the header and any child rows already written. The
                        // exception is then thrown again to the caller.
                        oTrans.Rollback();
                        // The connection is closed before the exception leaves. The enclosing
                        // using blocks still dispose the transaction and the connection as it
                        // propagates.
                        oConn.Close();
                        // The caller receives the exception, and the method returns no ID on this
                        // path.
                        throw exc;
                    }// catch
                }//NpgsqlTransaction oTrans = oConn.BeginTransaction() 
                // This is reached only on success or when the header ID was not positive, because
                // the catch rethrows.
                oConn.Close();
            }//NpgsqlConnection oConn = this.GetConnectionJur() 


            // The result is 0 when the header ID was not positive, and otherwise the committed
            // InvoiceID.
            return iInvoiceID;
        }



        /// <summary>
        /// Writes a client-based snapshot on its own connection, outside any transaction. It
        /// returns false on any exception instead of throwing, so callers must check the result.
        /// </summary>
        public virtual bool MMU_Invoice_MakeSnapshot(int iInvoiceID, string sSerialNumber, long lClientID, DateTime NSD)
        {
            // The try also covers obtaining the connection, so a failure there returns false as
            // well.
            try
            {
                using (NpgsqlConnection oConn = this.GetConnectionJur())
                {
                    using (NpgsqlCommand oCmd = new NpgsqlCommand()) // Sql and server snap shot
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandText = "usp_MMU_Invoice_MakeSnapshot";
                        // No transaction is attached, so the snapshot is written on its own and is
                        // not tied to any invoice save in progress.
                        oCmd.Connection = oConn;

                        oCmd.Parameters.AddWithValue("@InvoiceID", iInvoiceID);
                        oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.Input;

                        // The procedure always receives 1 here, the same as in the client-based
                        // branch of SaveInvoice.
                        oCmd.Parameters.AddWithValue("@Revision", 1);
                        oCmd.Parameters["@Revision"].Direction = ParameterDirection.Input;

                        oCmd.Parameters.Add("@SerialNum", NpgsqlDbType.Char, 8); // Device serial number
                        oCmd.Parameters["@SerialNum"].Direction = ParameterDirection.Input;
                        oCmd.Parameters["@SerialNum"].Value = cNull.ToDB(sSerialNumber);

                        oCmd.Parameters.Add("@ClientID", NpgsqlDbType.Bigint);
                        oCmd.Parameters["@ClientID"].Direction = ParameterDirection.Input;
                        // lClientID is a non-nullable long here, so the value passed to ToDB is
                        // always a number, never null.
                        oCmd.Parameters["@ClientID"].Value = cNull.ToDB(lClientID);

                        oCmd.Parameters.Add("@NextServiceDate", NpgsqlDbType.Timestamp);
                        oCmd.Parameters["@NextServiceDate"].Direction = ParameterDirection.Input;
                        // NSD is a non-nullable DateTime, so an unset value reaches the procedure
                        // as DateTime.MinValue converted by cNull.ToDB, not as an absent argument.
                        oCmd.Parameters["@NextServiceDate"].Value = cNull.ToDB(NSD);

                        oCmd.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex)
            {
                // The exception object is discarded here, so a caller can only tell success from
                // failure by the returned bool.
                return false;
            }

            // True means ExecuteNonQuery completed without throwing. It says nothing about how
            // many rows the procedure changed.
            return true;
        }
        /// <summary>
        /// Writes a vehicle-based snapshot on its own connection, outside any transaction. It
        /// returns false on any exception instead of throwing.
        /// </summary>
        public virtual bool QS_Invoice_MakeSnapshot(int iInvoiceID, string sSerialNumber, long lVehicleID, DateTime NSD)
        {
            // The try also covers obtaining the connection, so any failure in this method returns
            // false.
            try
            {
                using (NpgsqlConnection oConn = this.GetConnectionJur())
                {
                    using (NpgsqlCommand oCmd = new NpgsqlCommand()) // Sql and server snap shot
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandText = "usp_Invoice_MakeSnapshot";
                        // Like the client-based version, this command has no transaction and
                        // commits on its own.
                        oCmd.Connection = oConn;

                        oCmd.Parameters.AddWithValue("@InvoiceID", iInvoiceID);
                        oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.Input;

                        oCmd.Parameters.AddWithValue("@Revision", 1);
                        oCmd.Parameters["@Revision"].Direction = ParameterDirection.Input;

                        oCmd.Parameters.Add("@SerialNum", NpgsqlDbType.Char, 8); // Device serial number
                        oCmd.Parameters["@SerialNum"].Direction = ParameterDirection.Input;
                        oCmd.Parameters["@SerialNum"].Value = cNull.ToDB(sSerialNumber);

                        oCmd.Parameters.Add("@VehicleID", NpgsqlDbType.Bigint);
                        oCmd.Parameters["@VehicleID"].Direction = ParameterDirection.Input;
                        // lVehicleID is a non-nullable long, so ToDB always receives a number
                        // here.
                        oCmd.Parameters["@VehicleID"].Value = cNull.ToDB(lVehicleID);

                        oCmd.Parameters.Add("@NextServiceDate", NpgsqlDbType.Timestamp);
                        oCmd.Parameters["@NextServiceDate"].Direction = ParameterDirection.Input;
                        oCmd.Parameters["@NextServiceDate"].Value = cNull.ToDB(NSD);

                        oCmd.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex)
            {
                // As in MMU_Invoice_MakeSnapshot, the error details are not kept.
                return false;
            }

            return true;
        }
        /// <summary>
        /// Saves each detail line under iInvoiceID, using the caller's connection and transaction.
        /// It returns the same collection with the database-assigned detail IDs filled in.
        /// </summary>
        public virtual cInvoiceDetailCollection SaveDetail(NpgsqlConnection oConn, NpgsqlTransaction oTrans, cInvoiceDetailCollection oDetailCol, int iInvoiceID, WebUserID AuditID)
        {

            // An empty collection makes no database calls and is returned unchanged.
            foreach (cInvoiceDetail oItem in oDetailCol)
            {
                // The wrapper item gets the new InvoiceID before its data row is taken, so the row
                // built next can see the assigned parent.
                oItem.InvoiceID = iInvoiceID;
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    // The description truncation and the -1 replacement below change only this
                    // data row. oItem's own description is not assigned in this method.
                    cInvoiceDetailDR oDR = oItem.GetInvoiceDetailDR();

                    //Truncate description if longer than 50
                    if (oDR.Description.Length > 50)
                        oDR.Description = oDR.Description.Substring(0, 50);

                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_InvoiceDetail_Save";
                    oCmd.Connection = oConn;
                    oCmd.Transaction = oTrans;
                    oCmd.Parameters.Add("@InvoiceDetailID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@InvoiceDetailID"].Direction = ParameterDirection.InputOutput;
                    // The existing detail ID goes in, and after execution the value the procedure
                    // leaves in this parameter is copied back onto oItem.
                    oCmd.Parameters["@InvoiceDetailID"].Value = cNull.ToDB(oDR.InvoiceDetailID);

                    oCmd.Parameters.Add("@InvoiceID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.Input;
                    // -1 marks a data row that has no parent yet; any other value is sent exactly
                    // as it already is.
                    if (oDR.InvoiceID == -1)
                        oDR.InvoiceID = iInvoiceID;

                    oCmd.Parameters["@InvoiceID"].Value = cNull.ToDB(oDR.InvoiceID);

                    oCmd.Parameters.Add("@FeeID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@FeeID"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@FeeID"].Value = cNull.ToDB(oDR.FeeID);

                    oCmd.Parameters.Add("@Description", NpgsqlDbType.Varchar);
                    oCmd.Parameters["@Description"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@Description"].Value = cNull.ToDB(oDR.Description);

                    // Qty is sent as SmallInt, the same width MapInvoiceDetail uses when it reads
                    // the column back with GetInt16.
                    oCmd.Parameters.Add("@Qty", NpgsqlDbType.Smallint);
                    oCmd.Parameters["@Qty"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@Qty"].Value = cNull.ToDB(oDR.Qty);

                    oCmd.Parameters.Add("@UnitPrice", NpgsqlDbType.Numeric);
                    oCmd.Parameters["@UnitPrice"].Direction = ParameterDirection.Input;
                    // UnitPrice, BasePrice and Cost are sent directly, without the cNull.ToDB
                    // conversion used for the other fields.
                    oCmd.Parameters["@UnitPrice"].Value = oDR.UnitPrice;

                    oCmd.Parameters.Add("@BasePrice", NpgsqlDbType.Numeric);
                    oCmd.Parameters["@BasePrice"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@BasePrice"].Value = oDR.BasePrice;

                    oCmd.Parameters.Add("@Taxed", NpgsqlDbType.Boolean);
                    oCmd.Parameters["@Taxed"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@Taxed"].Value = cNull.ToDB(oDR.Taxed);

                    //Audit fileds
                    oCmd.Parameters.AddWithValue("@AuditID", Convert.ToInt32(AuditID));
                    oCmd.Parameters["@AuditID"].Direction = ParameterDirection.Input;


                    oCmd.Parameters.Add("@Cost", NpgsqlDbType.Numeric);
                    oCmd.Parameters["@Cost"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@Cost"].Value = oDR.Cost;

                    oCmd.Parameters.Add("@UnInvoicedID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@UnInvoicedID"].Direction = ParameterDirection.Input;
                    // UnInvoicedID is the same column that MapInvoiceDetail reads back and that
                    // GetUnpaidUnInvoicedItems returns per row.
                    oCmd.Parameters["@UnInvoicedID"].Value = cNull.ToDB(oDR.UnInvoicedID);

                    // An exception here leaves the loop at once. Under SaveInvoice it leads to the
                    // rollback of the whole invoice.
                    oCmd.ExecuteNonQuery();

                    // The raw output object is stored as returned, with no conversion to int.
                    oItem.InvoiceDetailID = oCmd.Parameters["@InvoiceDetailID"].Value;
                }//using (NpgsqlCommand oCmd = new NpgsqlCommand()) // on Invoice Detail


            }//foreach : oPaymentCol 


            // The same collection instance is returned, now holding the IDs read back from the
            // database.
            return oDetailCol;
        }


        /// <summary>
        /// Saves payments for iInvoiceID, opening a connection only when none is passed. With a
        /// null oTrans, each payment is written outside any transaction.
        /// </summary>
        public virtual cPaymentCollection SavePayment(NpgsqlConnection oConn, NpgsqlTransaction oTrans, cPaymentCollection oPaymentCol, int iInvoiceID, WebUserID AuditID)
        {

            // This list is new on every call, so the once-only rule for the grant payment type
            // applies within one collection, not across separate calls.
            List<int> paymentPaymentType = new List<int>();

            // SaveInvoice always passes its own connection, so this branch is reached only when
            // another caller passes null.
            if (oConn == null)
                oConn = GetConnectionJur();
            foreach (cPayment oItem in oPaymentCol)
            {
                // InvoiceID is set on every item, including those skipped by the check below. A
                // skipped payment is therefore tied to the invoice in memory but never saved.
                oItem.InvoiceID = iInvoiceID;
                int iPayType = oItem.PaymentTypeID;
                // Payment type 22 is saved at most once per call, while every other type is always
                // saved. For example, types 22, 5, 22, 5 save 22, 5 and 5.
                if (!paymentPaymentType.Contains(iPayType) || iPayType != (int)PaymentTypeID.MN_HennepinCtyGrant)
                {
                    // Every saved type is recorded, but the list only ever changes the outcome for
                    // type 22.
                    paymentPaymentType.Add(oItem.PaymentTypeID);
                    // The data row is taken only for payments that pass the check, so skipped
                    // items never build a command.
                    cPaymentDR oDR = oItem.GetPaymentDR();

                    using (NpgsqlCommand oCmd = new NpgsqlCommand())
                    {
                        oCmd.CommandType = CommandType.StoredProcedure;
                        oCmd.CommandText = "usp_Payment_Save";
                        oCmd.Connection = oConn;
                        // A null oTrans leaves the command without a transaction, and each payment
                        // then commits on its own as it runs.
                        if (oTrans != null)
                            oCmd.Transaction = oTrans;
                        oCmd.Parameters.Add("@PaymentID", NpgsqlDbType.Integer);
                        oCmd.Parameters["@PaymentID"].Direction = ParameterDirection.InputOutput;
                        // The existing PaymentID goes in, and the procedure's value replaces it on
                        // oItem after execution.
                        oCmd.Parameters["@PaymentID"].Value = cNull.ToDB(oDR.PaymentID);

                        oCmd.Parameters.Add("@InvoiceID", NpgsqlDbType.Integer);
                        oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.Input;
                        if (oDR.InvoiceID == -1)
                            oDR.InvoiceID = iInvoiceID;
                        oCmd.Parameters["@InvoiceID"].Value = cNull.ToDB(oDR.InvoiceID);

                        oCmd.Parameters.Add("@PaymentTypeID", NpgsqlDbType.Integer);
                        oCmd.Parameters["@PaymentTypeID"].Direction = ParameterDirection.Input;
                        oCmd.Parameters["@PaymentTypeID"].Value = cNull.ToDB(oDR.PaymentTypeID);

                        oCmd.Parameters.Add("@PaymentDT", NpgsqlDbType.Timestamp);
                        oCmd.Parameters["@PaymentDT"].Direction = ParameterDirection.Input;
                        oCmd.Parameters["@PaymentDT"].Value = cNull.ToDB(oDR.PaymentDT);

                        oCmd.Parameters.Add("@RefNo", NpgsqlDbType.Varchar);
                        oCmd.Parameters["@RefNo"].Direction = ParameterDirection.Input;
                        oCmd.Parameters["@RefNo"].Value = cNull.ToDB(oDR.RefNo);

                        oCmd.Parameters.Add("@Amt", NpgsqlDbType.Numeric);
                        oCmd.Parameters["@Amt"].Direction = ParameterDirection.Input;
                        // Amt is assigned directly, without the cNull conversion used for the
                        // other payment fields.
                        oCmd.Parameters["@Amt"].Value = oDR.Amt;

                        //Audit fileds
                        oCmd.Parameters.AddWithValue("@AuditID", Convert.ToInt32(AuditID));
                        oCmd.Parameters["@AuditID"].Direction = ParameterDirection.Input;

                        // Under SaveInvoice, an exception here aborts the loop and rolls back the
                        // header and every row saved before it.
                        oCmd.ExecuteNonQuery();

                        // As with detail lines, the raw output object is stored as returned, with
                        // no conversion to int.
                        oItem.PaymentID = oCmd.Parameters["@PaymentID"].Value;
                    }//using (NpgsqlCommand oCmd = new NpgsqlCommand()) // Payment
                }
            }//foreach : oPaymentCol 


            // Payments skipped by the type check are still in the returned collection, with their
            // PaymentID left as it was.
            return oPaymentCol;
        }

        /// <summary>
        /// Saves adjustments under iInvoiceID on the caller's connection and transaction. A NULL
        /// returned ID becomes -1 on the item.
        /// </summary>
        public virtual cAdjustmentCollection SaveAdjustment(NpgsqlConnection oConn, NpgsqlTransaction oTrans, cAdjustmentCollection oAdjustmentCol, int iInvoiceID, WebUserID AuditID)
        {

            // An empty collection makes no calls and comes back as it was passed.
            foreach (cAdjustment oItem in oAdjustmentCol)
            {
                oItem.InvoiceID = iInvoiceID;
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    // The -1 check below works on this data row, not on oItem, whose InvoiceID has
                    // already been set above.
                    cAdjustmentDR oDR = oItem.GetAdjustmentDR();
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Adjustment_Save";
                    oCmd.Connection = oConn;
                    // Transaction is assigned even when oTrans is null, in which case the command
                    // runs outside any transaction.
                    oCmd.Transaction = oTrans;

                    oCmd.Parameters.Add("@AdjustmentID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@AdjustmentID"].Direction = ParameterDirection.InputOutput;
                    oCmd.Parameters["@AdjustmentID"].Value = cNull.ToDB(oDR.AdjustmentID);

                    oCmd.Parameters.Add("@InvoiceID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.Input;
                    if (oDR.InvoiceID == -1)
                        oDR.InvoiceID = iInvoiceID;
                    oCmd.Parameters["@InvoiceID"].Value = cNull.ToDB(oDR.InvoiceID);

                    oCmd.Parameters.Add("@AdjustmentTypeID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@AdjustmentTypeID"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@AdjustmentTypeID"].Value = cNull.ToDB(oDR.AdjustmentTypeID);

                    oCmd.Parameters.Add("@AdjustmentDT", NpgsqlDbType.Timestamp);
                    oCmd.Parameters["@AdjustmentDT"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@AdjustmentDT"].Value = cNull.ToDB(oDR.AdjustmentDT);

                    oCmd.Parameters.Add("@Note", NpgsqlDbType.Varchar);
                    oCmd.Parameters["@Note"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@Note"].Value = cNull.ToDB(oDR.Note);

                    oCmd.Parameters.Add("@Amt", NpgsqlDbType.Numeric);
                    oCmd.Parameters["@Amt"].Direction = ParameterDirection.Input;
                    // Unlike the payment and detail amounts, the adjustment amount goes through
                    // cNull.ToDB.
                    oCmd.Parameters["@Amt"].Value = cNull.ToDB(oDR.Amt);

                    //Audit fileds
                    oCmd.Parameters.AddWithValue("@AuditID", Convert.ToInt32(AuditID));
                    oCmd.Parameters["@AuditID"].Direction = ParameterDirection.Input;

                    // An exception here stops the loop, leaving earlier adjustments with their new
                    // IDs in memory.
                    oCmd.ExecuteNonQuery();

                    oItem.AdjustmentID = cNull.ToSysInt32(oCmd.Parameters["@AdjustmentID"].Value, -1);
                }//using (NpgsqlCommand oCmd = new NpgsqlCommand()) // on Adjustment Detail 

            }//foreach : oPaymentCol 


            // The returned collection is the one passed in, with each AdjustmentID replaced by the
            // value read back.
            return oAdjustmentCol;
        }
        /// <summary>
        /// Saves tax rows under iInvoiceID. When oConn is null, each row gets a connection from
        /// GetConnectionJur.
        /// </summary>
        public virtual List<cInvoiceTaxDR> SaveTax(NpgsqlConnection oConn, NpgsqlTransaction oTrans, List<cInvoiceTaxDR> oTaxCol, int iInvoiceID, WebUserID AuditID)
        {
            // Tax rows are plain data rows, so each one is updated directly, with no wrapper
            // object in between.
            foreach (cInvoiceTaxDR oItem in oTaxCol)
            {
                oItem.InvoiceID = iInvoiceID;
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_InvoiceTax_Save";
                    // Under SaveInvoice a connection is always passed. A null oConn makes this
                    // call GetConnectionJur again for each tax row.
                    if (oConn == null)
                    {
                        oCmd.Connection = GetConnectionJur();
                    }
                    else
                    {
                        oCmd.Connection = oConn;
                    }
                    // oTrans is assigned as passed; when it is null, each tax row is written
                    // outside any transaction.
                    oCmd.Transaction = oTrans;

                    oCmd.Parameters.Add("@InvoiceTaxID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@InvoiceTaxID"].Direction = ParameterDirection.InputOutput;
                    // The existing tax ID is sent in and replaced after execution by the
                    // procedure's output.
                    oCmd.Parameters["@InvoiceTaxID"].Value = cNull.ToDB(oItem.InvoiceTaxID);

                    oCmd.Parameters.Add("@InvoiceID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.Input;
                    if (oItem.InvoiceID == -1)
                        oItem.InvoiceID = iInvoiceID;
                    oCmd.Parameters["@InvoiceID"].Value = cNull.ToDB(oItem.InvoiceID);

                    oCmd.Parameters.Add("@TaxRegionID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@TaxRegionID"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@TaxRegionID"].Value = cNull.ToDB(oItem.TaxRegionID);

                    oCmd.Parameters.Add("@Amt", NpgsqlDbType.Numeric);
                    oCmd.Parameters["@Amt"].Direction = ParameterDirection.Input;
                    // The tax amount is sent without the cNull conversion, the same as the detail
                    // prices.
                    oCmd.Parameters["@Amt"].Value = oItem.Amt;

                    //Audit fileds
                    oCmd.Parameters.AddWithValue("@AuditID", (int)AuditID);
                    oCmd.Parameters["@AuditID"].Direction = ParameterDirection.Input;

                    oCmd.ExecuteNonQuery();

                    // A direct cast is used here, so a NULL output would throw instead of becoming
                    // -1 as it does for adjustments.
                    oItem.InvoiceTaxID = (int)oCmd.Parameters["@InvoiceTaxID"].Value;
                }
            }
            // The same list is returned, with every InvoiceTaxID set from the procedure's output.
            return oTaxCol;
        }

        public virtual List<cInvoiceHistDR> GetInvoiceHist(long iClientID, bool MultipleJurisdictionSearch = true)
        {
            List<cInvoiceHistDR> oInfoCol = new List<cInvoiceHistDR>();
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Invoice_ListHistory";
                    oCmd.Connection = oConn;
                    // The client ID is sent as a long, so AddWithValue types it as Bigint.
                    oCmd.Parameters.AddWithValue("@ClientID", iClientID);
                    oCmd.Parameters.AddWithValue("@GetOtherJurs", MultipleJurisdictionSearch);
                    // CloseConnection closes the connection when the reader closes. The later
                    // Close call on the connection is then harmless.
                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            // The ordinals struct is filled once for this reader and passed by
                            // value to each PopulateAcctHist call.
                            AcctHistOrdinals oOrd;
                            oOrd = new AcctHistOrdinals();

                            // Column positions are looked up once before the loop. A column
                            // missing from the result throws IndexOutOfRangeException before any
                            // row is read.
                            oOrd.ordTransDT = oDR.GetOrdinal("TransDT");
                            oOrd.ordTrans = oDR.GetOrdinal("Trans");
                            oOrd.ordInvoiceNumber = oDR.GetOrdinal("InvoiceNumber");
                            oOrd.ordInvoiceID = oDR.GetOrdinal("InvoiceID");
                            oOrd.ordInvoiceAmt = oDR.GetOrdinal("InvoiceAmt");
                            oOrd.ordCreditAmt = oDR.GetOrdinal("CreditAmt");
                            oOrd.ordRefundAmt = oDR.GetOrdinal("RefundAmt");
                            oOrd.ordDebitAmt = oDR.GetOrdinal("DebitAmt");
                            oOrd.ordVoid = oDR.GetOrdinal("Void");
                            oOrd.ordPaymentType = oDR.GetOrdinal("PaymentType");
                            oOrd.ordRefNo = oDR.GetOrdinal("RefNo");
                            oOrd.ordPmtAmt = oDR.GetOrdinal("PmtAmt");
                            oOrd.ordReportID = oDR.GetOrdinal("ReportID");

                            // Each row becomes one cInvoiceHistDR, in the order the procedure
                            // returns the rows.
                            while (oDR.Read())
                            {
                                oInfoCol.Add(this.PopulateAcctHist(oDR, oOrd));
                            }
                        }
                        // Closing the reader also closes the connection because of
                        // CommandBehavior.CloseConnection.
                        oDR.Close();
                    }
                }
                // Close is called again on the already closed connection before the using block
                // disposes it.
                oConn.Close();
            }

            // Returns an empty list when the procedure returns no rows.
            return oInfoCol; ;
        }
        /// <summary>
        /// Maps one history row; NULL text becomes the cNull default, and NULL IDs become -1.
        /// </summary>
        private cInvoiceHistDR PopulateAcctHist(NpgsqlDataReader oDR, AcctHistOrdinals oOrd)
        {
            // Every column is read through GetValue and converted by cNull, so a NULL never throws
            // here. Each column named in the ordinals lookup must still exist.
            cInvoiceHistDR oInfo = new cInvoiceHistDR();

            oInfo.TransDT = cNull.ToSysDateTime(oDR.GetValue(oOrd.ordTransDT));
            oInfo.Trans = cNull.ToSysString(oDR.GetValue(oOrd.ordTrans));
            // InvoiceNumber uses the ToSysInt64 overload without an explicit fallback, unlike the
            // ID columns, which fall back to -1.
            oInfo.InvoiceNumber = cNull.ToSysInt64(oDR.GetValue(oOrd.ordInvoiceNumber));
            oInfo.InvoiceID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordInvoiceID), -1);
            oInfo.InvoiceAmt = cNull.ToSysDecimal(oDR.GetValue(oOrd.ordInvoiceAmt));
            oInfo.CreditAmt = cNull.ToSysDecimal(oDR.GetValue(oOrd.ordCreditAmt));
            oInfo.RefundAmt = cNull.ToSysDecimal(oDR.GetValue(oOrd.ordRefundAmt));
            oInfo.DebitAmt = cNull.ToSysDecimal(oDR.GetValue(oOrd.ordDebitAmt));
            // Void is read as an int with -1 for NULL here, while the location list reads it as a
            // bool.
            oInfo.Void = cNull.ToSysInt32(oDR.GetValue(oOrd.ordVoid), -1);
            // PaymentType, RefNo and PmtAmt come from the same row as the invoice columns. On rows
            // that are not payments they come back as cNull defaults when the procedure leaves
            // them NULL.
            oInfo.PaymentType = cNull.ToSysString(oDR.GetValue(oOrd.ordPaymentType));
            oInfo.RefNo = cNull.ToSysString(oDR.GetValue(oOrd.ordRefNo));
            oInfo.PmtAmt = cNull.ToSysDecimal(oDR.GetValue(oOrd.ordPmtAmt));
            // A NULL ReportID becomes -1, the same fallback used for InvoiceID.
            oInfo.ReportID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordReportID), -1);


            return oInfo;
        }

        /// <summary>
        /// All arguments default to 0 and are sent as 0, not as NULL, so the procedure receives 0
        /// for any filter the caller leaves out.
        /// </summary>
        public virtual List<cInvoiceDetailDR> GetInvoiceDefaults(int iApptID = 0, long iVehicleID = 0, ServiceID iServiceID = 0, JurisdictionID iJurisdictionID = 0, long iClientID = 0)
        {
            // The list is created before the connection opens, so a call whose procedure returns
            // no rows yields an empty list rather than null.
            List<cInvoiceDetailDR> oInfoCol = new List<cInvoiceDetailDR>();
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Connection = oConn;
                    oCmd.CommandText = "usp_InvoiceDetail_Defaults";

                    // AddWithValue infers Integer for the int and the two enum casts, and Bigint
                    // for the two long IDs.
                    oCmd.Parameters.AddWithValue("@AppointmentID", iApptID);
                    oCmd.Parameters.AddWithValue("@VehicleID", iVehicleID);
                    oCmd.Parameters.AddWithValue("@ServiceID", (int)iServiceID);
                    oCmd.Parameters.AddWithValue("@JurisdictionID", (int)iJurisdictionID);
                    oCmd.Parameters.AddWithValue("@ClientID", iClientID);

                    // CloseConnection ties the connection's lifetime to the reader, so closing the
                    // reader below also closes the connection.
                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            InvoiceDetailOrdinals oOrd;
                            oOrd = new InvoiceDetailOrdinals();

                            // These thirteen column names must all be present in the procedure's
                            // result. GetOrdinal throws on the first one that is missing.
                            oOrd.ordInvoiceDetailID = oDR.GetOrdinal("InvoiceDetailID");
                            oOrd.ordInvoiceID = oDR.GetOrdinal("InvoiceID");
                            oOrd.ordFeeID = oDR.GetOrdinal("FeeID");
                            oOrd.ordServiceID = oDR.GetOrdinal("ServiceID");
                            oOrd.ordDescription = oDR.GetOrdinal("Description");
                            oOrd.ordQty = oDR.GetOrdinal("Qty");
                            oOrd.ordUnitPrice = oDR.GetOrdinal("UnitPrice");
                            oOrd.ordBasePrice = oDR.GetOrdinal("BasePrice");
                            oOrd.ordTaxed = oDR.GetOrdinal("Taxed");
                            oOrd.ordCost = oDR.GetOrdinal("Cost");
                            oOrd.ordFeeServiceID = oDR.GetOrdinal("FeeServiceID");
                            // The field name ordAutoPopluated is kept as spelled; it holds the
                            // position of the AutoPopulated column.
                            oOrd.ordAutoPopluated = oDR.GetOrdinal("AutoPopulated");
                            oOrd.ordQuantityLinked = oDR.GetOrdinal("QuantityLinked");


                            while (oDR.Read())
                            {
                                // PopulateInvoiceDetail converts each row with -1 fallbacks for
                                // the IDs.
                                oInfoCol.Add(this.PopulateInvoiceDetail(oDR, oOrd));
                            }
                        }
                        oDR.Close();
                    }
                }
                oConn.Close();
            }

            return oInfoCol; ;
        }
        /// <summary>
        /// Maps one default detail row. It reads four columns that MapInvoiceDetail does not:
        /// ServiceID, FeeServiceID, AutoPopulated and QuantityLinked. NULL IDs become -1 here,
        /// while MapInvoiceDetail leaves the data row's own defaults in place.
        /// </summary>
        private cInvoiceDetailDR PopulateInvoiceDetail(NpgsqlDataReader oDR, InvoiceDetailOrdinals oOrd)
        {
            cInvoiceDetailDR oInfo = new cInvoiceDetailDR();


            oInfo.InvoiceDetailID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordInvoiceDetailID), -1);
            oInfo.InvoiceID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordInvoiceID), -1);
            oInfo.FeeID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordFeeID), -1);
            oInfo.ServiceID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordServiceID), -1);
            oInfo.Description = cNull.ToSysString(oDR.GetValue(oOrd.ordDescription));
            // Qty uses the 16-bit conversion, matching the SmallInt type used when detail lines
            // are saved.
            oInfo.Qty = cNull.ToSysInt16(oDR.GetValue(oOrd.ordQty));
            oInfo.UnitPrice = cNull.ToSysDecimal(oDR.GetValue(oOrd.ordUnitPrice));
            oInfo.BasePrice = cNull.ToSysDecimal(oDR.GetValue(oOrd.ordBasePrice));
            // Taxed, AutoPopulated and QtyLinked all go through ToSysBoolean, so a NULL becomes
            // that conversion's default instead of throwing.
            oInfo.Taxed = cNull.ToSysBoolean(oDR.GetValue(oOrd.ordTaxed));
            oInfo.Cost = cNull.ToSysDecimal(oDR.GetValue(oOrd.ordCost));
            oInfo.FeeServiceID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordFeeServiceID), -1);
            oInfo.AutoPopulated = cNull.ToSysBoolean(oDR.GetValue(oOrd.ordAutoPopluated));
            oInfo.QtyLinked = cNull.ToSysBoolean(oDR.GetValue(oOrd.ordQuantityLinked));

            return oInfo;
        }

        /// <summary>
        /// Returns one page of invoices for a location. iCurrentPage and iPageSize are passed
        /// through unchanged, so any paging is done by the procedure.
        /// </summary>
        public virtual List<cInvoiceList_LocationDR> GetInvoice_ListByLocation(LocationID iLocationID, int iCurrentPage,
                int iPageSize)
        {
            List<cInvoiceList_LocationDR> oInfoCol = new List<cInvoiceList_LocationDR>();
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Invoice_ListLocation";
                    oCmd.Connection = oConn;

                    // The LocationID argument is converted to its integer value before being sent.
                    oCmd.Parameters.AddWithValue("@LocationID", Convert.ToInt32(iLocationID));
                    oCmd.Parameters.AddWithValue("@CurrentPage", iCurrentPage);
                    oCmd.Parameters.AddWithValue("@PageSize", iPageSize);


                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            InvoiceList_LocationOrdinals oOrd;
                            oOrd = new InvoiceList_LocationOrdinals();

                            oOrd.ordInvoiceID = oDR.GetOrdinal("InvoiceID");
                            oOrd.ordVoid = oDR.GetOrdinal("Void");
                            oOrd.ordFirstName = oDR.GetOrdinal("FirstName");
                            // The result column is named MidName, and its position is stored in
                            // the struct's ordMiddleName field.
                            oOrd.ordMiddleName = oDR.GetOrdinal("MidName");
                            oOrd.ordLastName = oDR.GetOrdinal("LastName");
                            oOrd.ordApptTime = oDR.GetOrdinal("ApptTime");
                            oOrd.ordInvoiceNumber = oDR.GetOrdinal("InvoiceNumber");
                            // This struct field has no "ord" prefix but holds the position of the
                            // ReportID column like the others.
                            oOrd.ReportID = oDR.GetOrdinal("ReportID");
                            oOrd.ordNote = oDR.GetOrdinal("Note");
                            oOrd.ordInvoiceAmt = oDR.GetOrdinal("InvoiceAmt");

                            // Rows are added in the order the procedure returns them. The list may
                            // be shorter than iPageSize on the last page.
                            while (oDR.Read())
                            {
                                oInfoCol.Add(this.PopulateInvoiceList_Location(oDR, oOrd));
                            }
                        }
                        oDR.Close();
                    }
                }
                oConn.Close();
            }

            return oInfoCol;
        }

        /// <summary>
        /// Fetches a single invoice by its ID but returns a list, using the same columns and mapper
        /// as the location list. The list is empty when no invoice matches and can hold more than
        /// one entry if the procedure returns several rows.
        /// </summary>
        public virtual List<cInvoiceList_LocationDR> GetInvoice_ByInvoiceID(int invNum)
        {
            List<cInvoiceList_LocationDR> oInfoCol = new List<cInvoiceList_LocationDR>();
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Invoice_ByInvoiceID";
                    oCmd.Connection = oConn;

                    // invNum is already an int, so the value sent is invNum itself.
                    oCmd.Parameters.AddWithValue("@InvoiceID", Convert.ToInt32(invNum));


                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            // The same ordinals struct type as the location list is used, so both
                            // procedures must return the same ten column names.
                            InvoiceList_LocationOrdinals oOrd;
                            oOrd = new InvoiceList_LocationOrdinals();

                            oOrd.ordInvoiceID = oDR.GetOrdinal("InvoiceID");
                            oOrd.ordVoid = oDR.GetOrdinal("Void");
                            oOrd.ordFirstName = oDR.GetOrdinal("FirstName");
                            oOrd.ordMiddleName = oDR.GetOrdinal("MidName");
                            oOrd.ordLastName = oDR.GetOrdinal("LastName");
                            oOrd.ordApptTime = oDR.GetOrdinal("ApptTime");
                            oOrd.ordInvoiceNumber = oDR.GetOrdinal("InvoiceNumber");
                            oOrd.ReportID = oDR.GetOrdinal("ReportID");
                            oOrd.ordNote = oDR.GetOrdinal("Note");
                            oOrd.ordInvoiceAmt = oDR.GetOrdinal("InvoiceAmt");

                            while (oDR.Read())
                            {
                                // Each row goes through PopulateInvoiceList_Location, the mapper
                                // shared with GetInvoice_ListByLocation.
                                oInfoCol.Add(this.PopulateInvoiceList_Location(oDR, oOrd));
                            }
                        }
                        oDR.Close();
                    }
                }
                oConn.Close();
            }

            return oInfoCol;
        }

        /// <summary>
        /// Shared mapper for the location-list and by-ID results; both queries must return the same
        /// ten columns.
        /// </summary>
        private cInvoiceList_LocationDR PopulateInvoiceList_Location(NpgsqlDataReader oDR, InvoiceList_LocationOrdinals oOrd)
        {
            // NULL IDs become -1 and NULL text becomes the cNull string default, so a partly empty
            // row still maps without throwing.
            cInvoiceList_LocationDR oInfo = new cInvoiceList_LocationDR();

            oInfo.InvoiceID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordInvoiceID), -1);
            // Void is read as a bool here. PopulateAcctHist reads the same kind of flag as an int.
            oInfo.Void = cNull.ToSysBoolean(oDR.GetValue(oOrd.ordVoid));
            oInfo.FirstName = cNull.ToSysString(oDR.GetValue(oOrd.ordFirstName));
            oInfo.MiddleName = cNull.ToSysString(oDR.GetValue(oOrd.ordMiddleName));
            oInfo.LastName = cNull.ToSysString(oDR.GetValue(oOrd.ordLastName));
            oInfo.ApptTime = cNull.ToSysDateTime(oDR.GetValue(oOrd.ordApptTime));
            // InvoiceNumber is read as a 64-bit value, matching the Bigint used when the invoice
            // is saved.
            oInfo.InvoiceNumber = cNull.ToSysInt64(oDR.GetValue(oOrd.ordInvoiceNumber));
            oInfo.ReportID = cNull.ToSysInt32(oDR.GetValue(oOrd.ReportID), -1);
            oInfo.Note = cNull.ToSysString(oDR.GetValue(oOrd.ordNote));
            oInfo.InvoiceAmt = cNull.ToSysDecimal(oDR.GetValue(oOrd.ordInvoiceAmt));

            return oInfo;
        }

        /// <summary>
        /// Voids one invoice through the procedure on its own connection, with no transaction from
        /// this class.
        /// </summary>
        public virtual void VoidInvoice(int iInvoiceID, string strVoidReason, WebUserID iWebUserID)
        {
            // The connection comes from GetConnectionJur and is used without an Open call, so it
            // must already be open.
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Invoice_Void";
                    oCmd.Connection = oConn;

                    oCmd.Parameters.AddWithValue("@InvoiceID", iInvoiceID);
                    oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.Input;

                    // The reason text is sent with a type inferred from the string, with no length
                    // limit applied here.
                    oCmd.Parameters.AddWithValue("@VoidReason", strVoidReason);
                    oCmd.Parameters["@VoidReason"].Direction = ParameterDirection.Input;

                    //Audit fileds
                    oCmd.Parameters.AddWithValue("@AuditID", (int)iWebUserID);
                    oCmd.Parameters["@AuditID"].Direction = ParameterDirection.Input;

                    // Any exception from the procedure propagates to the caller; nothing is caught
                    // in this method.
                    oCmd.ExecuteNonQuery();
                }
                oConn.Close();
            }
        }

        /// <summary>
        /// Reverses a void through usp_Invoice_UnVoid; only the invoice ID and the audit user are
        /// sent.
        /// </summary>
        public virtual void UnVoidInvoice(int iInvoiceID, WebUserID iWebUserID)
        {
            // Unlike VoidInvoice, no reason is sent, only the invoice and the audit user.
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Invoice_UnVoid";
                    oCmd.Connection = oConn;

                    oCmd.Parameters.AddWithValue("@InvoiceID", iInvoiceID);
                    oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.Input;

                    //Audit fileds
                    oCmd.Parameters.AddWithValue("@AuditID", (int)iWebUserID);
                    oCmd.Parameters["@AuditID"].Direction = ParameterDirection.Input;

                    // As with voiding, errors surface only as exceptions, since the method returns
                    // nothing.
                    oCmd.ExecuteNonQuery();
                }
                oConn.Close();
            }
        }

        /// <summary>
        /// Reads the invoice's service data through output parameters, not a result set. Fields
        /// left NULL by the procedure become -1 or the cNull defaults.
        /// </summary>
        public virtual cInvoiceServiceInfoDR GetInvoiceServiceInfo(int iInvoiceID)
        {
            // The result object is created up front, so the method always returns an instance even
            // when the procedure leaves every output NULL.
            cInvoiceServiceInfoDR oInfo = new cInvoiceServiceInfoDR();

            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Invoice_GetServiceInfo";
                    oCmd.Connection = oConn;

                    // @InvoiceID is the only input; the six parameters after it are filled by the
                    // procedure.
                    oCmd.Parameters.AddWithValue("@InvoiceID", iInvoiceID);

                    // Size 0 is passed for these output parameters; their width comes from the
                    // NpgsqlDbType.
                    oCmd.Parameters.Add("@AppointmentID", NpgsqlDbType.Integer, 0);
                    oCmd.Parameters["@AppointmentID"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@ClientID", NpgsqlDbType.Bigint, 0);
                    oCmd.Parameters["@ClientID"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@VehicleID", NpgsqlDbType.Bigint, 0);
                    oCmd.Parameters["@VehicleID"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@ServiceID", NpgsqlDbType.Integer, 0);
                    oCmd.Parameters["@ServiceID"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@PaidToDate", NpgsqlDbType.Timestamp, 0);
                    oCmd.Parameters["@PaidToDate"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@NextMonitorDate", NpgsqlDbType.Timestamp, 0);
                    oCmd.Parameters["@NextMonitorDate"].Direction = ParameterDirection.Output;

                    // The output values are only readable after this call, which is why every
                    // assignment below follows it.
                    oCmd.ExecuteNonQuery();

                    // @InvoiceID is input-only, so this reads back the value that was sent.
                    oInfo.InvoiceID = cNull.ToSysInt32(oCmd.Parameters["@InvoiceID"].Value, -1);
                    oInfo.AppointmentID = cNull.ToSysInt32(oCmd.Parameters["@AppointmentID"].Value, -1);
                    // ClientID and VehicleID use the ToSysInt64 overload without an explicit
                    // fallback, while the int IDs fall back to -1.
                    oInfo.ClientID = cNull.ToSysInt64(oCmd.Parameters["@ClientID"].Value);
                    oInfo.VehicleID = cNull.ToSysInt64(oCmd.Parameters["@VehicleID"].Value);
                    oInfo.ServiceID = cNull.ToSysInt32(oCmd.Parameters["@ServiceID"].Value, -1);
                    oInfo.PaidToDate = cNull.ToSysDateTime(oCmd.Parameters["@PaidToDate"].Value);
                    oInfo.NextMonitorDate = cNull.ToSysDateTime(oCmd.Parameters["@NextMonitorDate"].Value);
                }
                oConn.Close();
            }

            return oInfo;
        }

        /// <summary>
        /// Gathers the values needed to start a new invoice for a vehicle, appointment and client.
        /// All results come from output parameters, and VehicleID is the one value that is both
        /// sent and possibly changed by the procedure.
        /// </summary>
        public virtual cNewInvoiceDataDR GetNewInvoiceData(long iVehicleID, int iAppointmentID, long iClientID)
        {
            cNewInvoiceDataDR oInfo = new cNewInvoiceDataDR();

            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Invoice_GetNewInvoiceData";
                    oCmd.Connection = oConn;

                    // AppointmentID and ClientID are input only; AddWithValue infers Integer and
                    // Bigint from the int and long.
                    oCmd.Parameters.AddWithValue("@AppointmentID", iAppointmentID);
                    oCmd.Parameters.AddWithValue("@ClientID", iClientID);
                    oCmd.Parameters.AddWithValue("@VehicleID", iVehicleID);
                    // Making VehicleID InputOutput lets the procedure return a vehicle ID
                    // different from the one passed in, and that returned value is what oInfo
                    // receives.
                    oCmd.Parameters["@VehicleID"].Direction = ParameterDirection.InputOutput;

                    // The remaining parameters are output only and start with no value, so each
                    // one stays NULL unless the procedure sets it.
                    oCmd.Parameters.Add("@PrevBal", NpgsqlDbType.Numeric, 0);
                    oCmd.Parameters["@PrevBal"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@PaidToDT", NpgsqlDbType.Timestamp, 0);
                    oCmd.Parameters["@PaidToDT"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@NextMonitorDate", NpgsqlDbType.Timestamp, 0);
                    oCmd.Parameters["@NextMonitorDate"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@NextAppointmentDT", NpgsqlDbType.Timestamp, 0);
                    oCmd.Parameters["@NextAppointmentDT"].Direction = ParameterDirection.Output;

                    // Output text longer than 40 characters is cut to 40 when it comes back.
                    oCmd.Parameters.Add("@ServiceDescription", NpgsqlDbType.Varchar, 40);
                    oCmd.Parameters["@ServiceDescription"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@NextAppointmentID", NpgsqlDbType.Integer, 0);
                    oCmd.Parameters["@NextAppointmentID"].Direction = ParameterDirection.Output;
                    oCmd.Parameters.Add("@ProgEOPEligibleDate", NpgsqlDbType.Timestamp, 0);
                    oCmd.Parameters["@ProgEOPEligibleDate"].Direction = ParameterDirection.Output;
                    oCmd.Parameters.Add("@MonitorDiscount", NpgsqlDbType.Integer, 0);
                    oCmd.Parameters["@MonitorDiscount"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@ProtPlan", NpgsqlDbType.Boolean, 0);
                    oCmd.Parameters["@ProtPlan"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@HomeLocationID", NpgsqlDbType.Integer, 0);
                    oCmd.Parameters["@HomeLocationID"].Direction = ParameterDirection.Output;
                    
                    oCmd.Parameters.Add("@Indigent", NpgsqlDbType.Boolean, 0);
                    oCmd.Parameters["@Indigent"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@ProgramTypeID", NpgsqlDbType.Integer, 0);
                    oCmd.Parameters["@ProgramTypeID"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@Indian", NpgsqlDbType.Boolean, 0);
                    oCmd.Parameters["@Indian"].Direction = ParameterDirection.Output;

                    
                    // All outputs are read after this call; an exception here leaves oInfo
                    // unreturned.
                    oCmd.ExecuteNonQuery();

                    // @AppointmentID is input-only, so this returns iAppointmentID unchanged.
                    oInfo.AppointmentID = cNull.ToSysInt32(oCmd.Parameters["@AppointmentID"].Value, -1);
                    // A NULL returned VehicleID becomes the ToSysInt64 default, not the iVehicleID
                    // that was passed in.
                    oInfo.VehicleID = cNull.ToSysInt64(oCmd.Parameters["@VehicleID"].Value);
                    oInfo.PrevBal = cNull.ToSysDecimal(oCmd.Parameters["@PrevBal"].Value);
                    oInfo.PaidToDT = cNull.ToSysDateTime(oCmd.Parameters["@PaidToDT"].Value);
                    oInfo.NextMonitorDate = cNull.ToSysDateTime(oCmd.Parameters["@NextMonitorDate"].Value);
                    oInfo.NextAppointmentDT = cNull.ToSysDateTime(oCmd.Parameters["@NextAppointmentDT"].Value);
                    oInfo.ServiceDescription = cNull.ToSysString(oCmd.Parameters["@ServiceDescription"].Value);
                    oInfo.NextAppointmentID = cNull.ToSysInt32(oCmd.Parameters["@NextAppointmentID"].Value, -1);
                    oInfo.ProgEOPEligibleDate = cNull.ToSysDateTime(oCmd.Parameters["@ProgEOPEligibleDate"].Value);
                    // MonitorDiscount and ProgramTypeID fall back to -1 like the ID outputs.
                    oInfo.MonitorDiscount = cNull.ToSysInt32(oCmd.Parameters["@MonitorDiscount"].Value, -1);
                    oInfo.ProtPlan = cNull.ToSysBoolean(oCmd.Parameters["@ProtPlan"].Value);
                    oInfo.HomeLocationID = cNull.ToSysInt32(oCmd.Parameters["@HomeLocationID"].Value, -1);
                    // Indigent, ProtPlan and Indian use ToSysBoolean, so a NULL output becomes
                    // that conversion's default.
                    oInfo.Indigent = cNull.ToSysBoolean(oCmd.Parameters["@Indigent"].Value);
                    oInfo.ProgramTypeID = cNull.ToSysInt32(oCmd.Parameters["@ProgramTypeID"].Value, -1);
                    oInfo.Indian = cNull.ToSysBoolean(oCmd.Parameters["@Indian"].Value);
                }
                oConn.Close();
            }

            return oInfo;
        }

        public virtual List<cInvoice_ListIncompleteDR> GetInvoiceIncompleteList(long iVehicleID, bool bNoComm)
        {
            List<cInvoice_ListIncompleteDR> oInfoCol = new List<cInvoice_ListIncompleteDR>();
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Invoice_ListIncomplete";
                    oCmd.Connection = oConn;

                    // The vehicle ID is sent as a long, typed Bigint by AddWithValue.
                    oCmd.Parameters.AddWithValue("@VehicleID", iVehicleID);
                    oCmd.Parameters.AddWithValue("@NoComm", bNoComm);

                    using (NpgsqlDataReader oDR = oCmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        if (oDR != null)
                        {
                            Invoice_ListIncompleteOrdinals oOrd;
                            oOrd = new Invoice_ListIncompleteOrdinals();

                            oOrd.ordInvoiceID = oDR.GetOrdinal("InvoiceID");
                            oOrd.ordInvoiceNumber = oDR.GetOrdinal("InvoiceNumber");
                            oOrd.ordInvoiceAmt = oDR.GetOrdinal("InvoiceAmt");
                            oOrd.ordInvoiceDate = oDR.GetOrdinal("InvoiceDate");
                            oOrd.ordAppointmentID = oDR.GetOrdinal("AppointmentID");
                            oOrd.ordServiceID = oDR.GetOrdinal("ServiceID");
                            oOrd.ordPaidToDt = oDR.GetOrdinal("PaidToDt");
                            oOrd.ordNextMonitorDate = oDR.GetOrdinal("NextMonitorDate");
                            oOrd.ordServiceDescription = oDR.GetOrdinal("ServiceDescription");
                            oOrd.ordOdometer = oDR.GetOrdinal("Odometer");
                            oOrd.ordSerialNumber = oDR.GetOrdinal("SerialNumber");
                            // The result column is spelled InvoiceSnaphotID, and this lookup must
                            // use that same spelling or GetOrdinal throws.
                            oOrd.ordInvoiceSnaphotID = oDR.GetOrdinal("InvoiceSnaphotID");

                            while (oDR.Read())
                            {
                                // Each row is mapped with -1 fallbacks for the IDs, Odometer and
                                // the snapshot ID.
                                oInfoCol.Add(this.PopulateInvoice_ListIncomplete(oDR, oOrd));
                            }
                        }
                        oDR.Close();
                    }
                }
                oConn.Close();
            }

            return oInfoCol; ;
        }
        /// <summary>
        /// Maps one incomplete-invoice row. NULL IDs and a NULL Odometer become -1, and text and
        /// dates become cNull defaults.
        /// </summary>
        private cInvoice_ListIncompleteDR PopulateInvoice_ListIncomplete(NpgsqlDataReader oDR, Invoice_ListIncompleteOrdinals oOrd)
        {
            cInvoice_ListIncompleteDR oInfo = new cInvoice_ListIncompleteDR();

            oInfo.InvoiceID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordInvoiceID), -1);
            oInfo.InvoiceNumber = cNull.ToSysInt64(oDR.GetValue(oOrd.ordInvoiceNumber));
            // InvoiceAmt goes through ToSysMoney here, while the other readers convert amounts
            // with ToSysDecimal.
            oInfo.InvoiceAmt = cNull.ToSysMoney(oDR.GetValue(oOrd.ordInvoiceAmt));
            oInfo.InvoiceDate = cNull.ToSysDateTime(oDR.GetValue(oOrd.ordInvoiceDate));
            oInfo.AppointmentID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordAppointmentID), -1);
            oInfo.ServiceID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordServiceID), -1);
            oInfo.PaidToDt = cNull.ToSysDateTime(oDR.GetValue(oOrd.ordPaidToDt));
            oInfo.NextMonitorDate = cNull.ToSysDateTime(oDR.GetValue(oOrd.ordNextMonitorDate));
            oInfo.ServiceDescription = cNull.ToSysString(oDR.GetValue(oOrd.ordServiceDescription));
            oInfo.Odometer = cNull.ToSysInt32(oDR.GetValue(oOrd.ordOdometer), -1);
            // SerialNumber comes back as text; it is the value later sent to the snapshot
            // procedures as the 8-character @SerialNum.
            oInfo.SerialNumber = cNull.ToSysString(oDR.GetValue(oOrd.ordSerialNumber));
            oInfo.InvoiceSnaphotID = cNull.ToSysInt32(oDR.GetValue(oOrd.ordInvoiceSnaphotID), -1);

            return oInfo;
        }

        /// <summary>
        /// Returns the next invoice number for a location, or -1 when the procedure leaves the
        /// output NULL.
        /// </summary>
        public virtual int GetNextInvoiceNumber(LocationID iLocationID)
        {
            // oInfo is assigned only inside the using block. An exception skips the return, so no
            // default value is needed.
            int oInfo;
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_Invoice_GetNextNum";
                    oCmd.Connection = oConn;

                    // AppointmentID and ClientID are always sent as NULL, so only the location
                    // decides the number.
                    oCmd.Parameters.AddWithValue("@AppointmentID", DBNull.Value);
                    oCmd.Parameters.AddWithValue("@ClientID", DBNull.Value);
                    // The output is declared as a 4-byte Integer, while SaveInvoice sends
                    // InvoiceNumber as Bigint.
                    oCmd.Parameters.Add("@InvoiceNum", NpgsqlDbType.Integer, 4);
                    oCmd.Parameters["@InvoiceNum"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.AddWithValue("@LocationID", (int)iLocationID);

                    // The number is read from the output parameter after execution, not from a
                    // result set.
                    oCmd.ExecuteNonQuery();

                    oInfo = cNull.ToSysInt32(oCmd.Parameters["@InvoiceNum"].Value, -1);
                }
                oConn.Close();
            }

            return oInfo;
        }




        /// <summary>
        /// Saves a violation report and always returns true; errors surface only as exceptions.
        /// </summary>
        public virtual bool SaveCTReport(cInvoiceReportRecordGeneric oReport, WebUserID AuditID)
        {
            // The connection from GetConnectionJur is used without Open, so it must already be
            // open, and no transaction is used.
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Connection = oConn;
                    oCmd.CommandText = "usp_CTReport_Save";
                    // The two ID parameters are sent as 0 on every call.
                    oCmd.Parameters.AddWithValue("@CTReportID", 0);
                    oCmd.Parameters.AddWithValue("@EventlogID", 0);
                    // ClientID and ViolationDT are sent with types inferred from the report's
                    // properties.
                    oCmd.Parameters.AddWithValue("@ClientID", oReport.ClientID);
                    oCmd.Parameters.AddWithValue("@ViolationDT", oReport.ViolationDate);
                    // Only the first character of ViolationType is sent. An empty string throws
                    // ArgumentOutOfRangeException, and a null one throws NullReferenceException.
                    oCmd.Parameters.AddWithValue("@CTViolationTypeID", oReport.ViolationType.Substring(0, 1));
                    // The audit user is recorded as @AddBy.
                    oCmd.Parameters.AddWithValue("@AddBy", Convert.ToInt32(AuditID));
                    
                    // Any exception from the procedure leaves the method before the true return.
                    oCmd.ExecuteNonQuery();
                }
                oConn.Close();
            }

            
            return true;
        }


        #region ContractorInvoice Functions
        /// <summary>
        /// Creates a contractor invoice and its detail lines in one transaction. It returns the new
        /// ID, or -1 with nothing committed when the header save yields no positive ID.
        /// </summary>
        public int SaveContractorInvoice(long lClientID, long lVehicleID, int iLocationID,
            DateTime dtServiceDate, int iServiceID, int iWebUserID, int iJurisdictionID, List<LocationServicePaymentXref> oServicePayments)
        {
            // The -1 start value is overwritten by the header save's output before it is tested.
            int iContInvoiceID = -1;
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                // The header and every detail line share this transaction, so the commit below
                // makes them visible together.
                using (NpgsqlTransaction oTrans = oConn.BeginTransaction())
                {
                    // One variable is reassigned to a fresh command for each statement, and each
                    // new command gets the same connection and transaction.
                    NpgsqlCommand oCmd;
                    #region Create Contractor Invoice
                    oCmd = new NpgsqlCommand();
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_ContractorInvoice_Save";
                    oCmd.Connection = oConn;
                    oCmd.Transaction = oTrans;

                    oCmd.Parameters.Add("@ContractorInvoiceID", NpgsqlDbType.Integer);
                    // The contractor invoice ID is output only; a new header is always created and
                    // no existing ID is sent.
                    oCmd.Parameters["@ContractorInvoiceID"].Direction = ParameterDirection.Output;

                    oCmd.Parameters.Add("@ClientID", NpgsqlDbType.Bigint);
                    oCmd.Parameters["@ClientID"].Direction = ParameterDirection.Input;
                    // The non-nullable arguments below all go through cNull.ToDB before being
                    // sent.
                    oCmd.Parameters["@ClientID"].Value = cNull.ToDB(lClientID);

                    oCmd.Parameters.Add("@VehicleID", NpgsqlDbType.Bigint);
                    oCmd.Parameters["@VehicleID"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@VehicleID"].Value = cNull.ToDB(lVehicleID);

                    oCmd.Parameters.Add("@LocationID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@LocationID"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@LocationID"].Value = cNull.ToDB(iLocationID);

                    oCmd.Parameters.Add("@ServiceDate", NpgsqlDbType.Timestamp);
                    oCmd.Parameters["@ServiceDate"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@ServiceDate"].Value = cNull.ToDB(dtServiceDate);

                    oCmd.Parameters.Add("@ServiceID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@ServiceID"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@ServiceID"].Value = cNull.ToDB(iServiceID);

                    oCmd.Parameters.Add("@WebUserID", NpgsqlDbType.Integer);
                    oCmd.Parameters["@WebUserID"].Direction = ParameterDirection.Input;
                    oCmd.Parameters["@WebUserID"].Value = cNull.ToDB(iWebUserID);

                    // If this throws, nothing has been committed, and the transaction is rolled
                    // back as it is disposed.
                    oCmd.ExecuteNonQuery();
                    // A direct cast is used here, so a NULL output throws, and the uncommitted
                    // transaction is rolled back when it is disposed.
                    iContInvoiceID = (int)oCmd.Parameters["@ContractorInvoiceID"].Value;
                    #endregion
                    // Detail lines are written only for a positive header ID, the same guard
                    // SaveInvoice uses.
                    if (iContInvoiceID > 0)
                    {

                        // With no service payments, exactly one default line is written with fixed
                        // values. With one or more, the loop below writes one line per entry
                        // instead.
                        if (oServicePayments.Count == 0)
                        {
                            #region  Create Contractor Invoice Detail Record
                            // This command has the same shape as the per-entry command in the loop
                            // below, but every value is a fixed literal.
                            oCmd = new NpgsqlCommand();
                            oCmd.CommandType = CommandType.StoredProcedure;
                            oCmd.CommandText = "usp_ContractorInvoiceDetail_Ins";
                            oCmd.Connection = oConn;
                            oCmd.Transaction = oTrans;

                            oCmd.Parameters.Add("@ContractorInvoiceID", NpgsqlDbType.Integer);
                            oCmd.Parameters["@ContractorInvoiceID"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@ContractorInvoiceID"].Value = cNull.ToDB(iContInvoiceID);

                            oCmd.Parameters.Add("@UnitPrice", NpgsqlDbType.Numeric);
                            oCmd.Parameters["@UnitPrice"].Direction = ParameterDirection.Input;
                            // The default line's price is fixed at 18 and its quantity at 1.
                            oCmd.Parameters["@UnitPrice"].Value = cNull.ToDB(18d);    // this is query price stuff

                            oCmd.Parameters.Add("@Description", NpgsqlDbType.Varchar);
                            oCmd.Parameters["@Description"].Direction = ParameterDirection.Input;
                            // The default line always uses this description text.
                            oCmd.Parameters["@Description"].Value = cNull.ToDB("Calibration Service Fee");

                            oCmd.Parameters.Add("@Qty", NpgsqlDbType.Smallint);
                            oCmd.Parameters["@Qty"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@Qty"].Value = cNull.ToDB(1);

                            oCmd.Parameters.Add("@ServicePaymentID", NpgsqlDbType.Integer);
                            oCmd.Parameters["@ServicePaymentID"].Direction = ParameterDirection.Input;
                            // The default line's ServicePaymentID is sent as 16 on every call.
                            oCmd.Parameters["@ServicePaymentID"].Value = cNull.ToDB(16);

                            oCmd.Parameters.Add("@WebUserID", NpgsqlDbType.Integer);
                            oCmd.Parameters["@WebUserID"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@WebUserID"].Value = cNull.ToDB(iWebUserID);

                            oCmd.ExecuteNonQuery();
                            #endregion

                        }
                        // Each line takes its price, description and ID from the cross-reference
                        // entry. ps.ServicePayment must be loaded, or reading its Description
                        // throws.
                        foreach (LocationServicePaymentXref ps in oServicePayments)
                        {
                            #region  Create Contractor Invoice Detail Record
                            // One detail line is inserted per cross-reference entry, all tied to
                            // the same contractor invoice ID.
                            oCmd = new NpgsqlCommand();
                            oCmd.CommandType = CommandType.StoredProcedure;
                            oCmd.CommandText = "usp_ContractorInvoiceDetail_Ins";
                            oCmd.Connection = oConn;
                            oCmd.Transaction = oTrans;

                            oCmd.Parameters.Add("@ContractorInvoiceID", NpgsqlDbType.Integer);
                            oCmd.Parameters["@ContractorInvoiceID"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@ContractorInvoiceID"].Value = cNull.ToDB(iContInvoiceID);

                            oCmd.Parameters.Add("@UnitPrice", NpgsqlDbType.Numeric);
                            oCmd.Parameters["@UnitPrice"].Direction = ParameterDirection.Input;
                            // Each line's price comes from the entry's Amount, so two entries with
                            // the same service payment still make two lines.
                            oCmd.Parameters["@UnitPrice"].Value = cNull.ToDB(ps.Amount);    // this is query price stuff

                            oCmd.Parameters.Add("@Description", NpgsqlDbType.Varchar);
                            oCmd.Parameters["@Description"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@Description"].Value = cNull.ToDB(ps.ServicePayment.Description);

                            oCmd.Parameters.Add("@Qty", NpgsqlDbType.Smallint);
                            oCmd.Parameters["@Qty"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@Qty"].Value = cNull.ToDB(1);

                            oCmd.Parameters.Add("@ServicePaymentID", NpgsqlDbType.Integer);
                            oCmd.Parameters["@ServicePaymentID"].Direction = ParameterDirection.Input;
                            // The ID written here is the entry's ServicePaymentId, the key its
                            // ServicePayment description belongs to.
                            oCmd.Parameters["@ServicePaymentID"].Value = cNull.ToDB(ps.ServicePaymentId);

                            oCmd.Parameters.Add("@WebUserID", NpgsqlDbType.Integer);
                            oCmd.Parameters["@WebUserID"].Direction = ParameterDirection.Input;
                            oCmd.Parameters["@WebUserID"].Value = cNull.ToDB(iWebUserID);

                            oCmd.ExecuteNonQuery();
                            #endregion

                        }
                        // The commit comes only after every detail line has been written.
                        oTrans.Commit();
                        // Returning inside the using blocks still disposes the committed
                        // transaction and the connection.
                        return iContInvoiceID;
                    }
                    else return -1;
                }

            }
        }
        #endregion
     
        /// <summary>
        /// Returns the value of the dbo.ClientBalance function for the client. A NULL result
        /// converts to 0, because Convert.ToDecimal maps DBNull to zero.
        /// </summary>
        public decimal getClientCurrentBalance(long iClientID)
        {
            // The connection and command share one using scope, so both are disposed when the
            // method returns.
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            using (NpgsqlCommand oCmd = new NpgsqlCommand())
            {
                // This is plain SQL text, because CommandType is left at its default of Text. It
                // calls the function once for one client.
                oCmd.CommandText = "select dbo.ClientBalance(@ClientID)";
                oCmd.Connection = oConn;

                oCmd.Parameters.Add("@ClientID", NpgsqlDbType.Bigint);
                // The value is set directly, with no cNull conversion, and typed as Bigint.
                oCmd.Parameters["@ClientID"].Value = iClientID;

                // The select returns one row, and ExecuteScalar hands back its single column for
                // Convert.ToDecimal.
                decimal oVal = Convert.ToDecimal(oCmd.ExecuteScalar());

                return oVal;
            }
        }

        /// <summary>
        /// Takes the balance from the client's snapshot with the highest InvoiceSnaphotID. It
        /// returns 0 when the client has no snapshot or that snapshot's balance is NULL.
        /// </summary>
        public decimal GetClientBalanceFromInvoiceSnapshot(long lClientID)
        {
            // The balance stays 0 unless a snapshot with a non-null Balance is found.
            decimal balance = 0;
            // This is the only method here that goes through the PlusJurDB data context instead of
            // an Npgsql command.
            using (PlusJurDB jurContext = new PlusJurDB(GetConnectionStringAs(false)))
            {
                // This new instance is replaced by the query result on the next line, so only the
                // query result is ever used.
                PlusInvoiceSnapshot sp = new PlusInvoiceSnapshot();
                // For example, if the client has snapshots with IDs 5, 9 and 7, the one with ID 9
                // is returned, and its Balance becomes the result.
                sp = jurContext.LSInvoiceSnapshots.Where(i => i.ClientID == lClientID).OrderByDescending(i => i.InvoiceSnaphotID).FirstOrDefault();
                if (sp != null && sp.Balance != null)
                {
                    // Balance is a nullable value, so its Value is read only after the null check
                    // above.
                    balance = sp.Balance.Value;
                }
            }

            return balance;
        }


        /// <summary>
        /// Returns the single scalar from the missed-appointment charge procedure. cNull handles a
        /// NULL or empty result.
        /// </summary>
        public decimal GetClientMissedApptChgBalance(long iClientID)
        {
            // retValue is replaced by the procedure's result, so the 0 start value is never
            // returned unless the conversion gives 0.
            decimal retValue = 0;

            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = new NpgsqlCommand())
                {
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.CommandText = "usp_MissedApptChargeBalance";
                    oCmd.Connection = oConn;

                    oCmd.Parameters.Add("@ClientID", NpgsqlDbType.Bigint);
                    oCmd.Parameters["@ClientID"].Direction = ParameterDirection.Input;
                    // The client ID goes through cNull.ToDB as in the other input parameters.
                    oCmd.Parameters["@ClientID"].Value = cNull.ToDB(iClientID);

                    retValue = cNull.ToSysDecimal(oCmd.ExecuteScalar());
                }
                // The connection is closed here before the using block disposes it.
                oConn.Close();
            }

            return retValue;

        }
        /// <summary>
        /// Saves one payment outside any transaction. This path does not apply the once-per-call
        /// rule SavePayment uses for type 22, and the new PaymentID is not read back.
        /// </summary>
        public virtual void SaveCreditCardPayment(cPayment oItem, int iInvoiceID, WebUserID AuditID)
        {
            // The connection and command share one using scope, and no transaction is attached, so
            // the payment commits on its own.
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            using (NpgsqlCommand oCmd = new NpgsqlCommand())
            {
                oCmd.CommandType = CommandType.StoredProcedure;
                oCmd.CommandText = "usp_Payment_Save";
                oCmd.Connection = oConn;

                oCmd.Parameters.Add("@PaymentID", NpgsqlDbType.Integer);
                oCmd.Parameters["@PaymentID"].Direction = ParameterDirection.InputOutput;
                // The item's current PaymentID is sent as the input value of an InputOutput
                // parameter.
                oCmd.Parameters["@PaymentID"].Value = cNull.ToDB(oItem.PaymentID);

                oCmd.Parameters.Add("@InvoiceID", NpgsqlDbType.Integer);
                oCmd.Parameters["@InvoiceID"].Direction = ParameterDirection.Input;
                // iInvoiceID is sent directly; oItem.InvoiceID is neither read nor changed here.
                oCmd.Parameters["@InvoiceID"].Value = cNull.ToDB(iInvoiceID);

                oCmd.Parameters.Add("@PaymentTypeID", NpgsqlDbType.Integer);
                oCmd.Parameters["@PaymentTypeID"].Direction = ParameterDirection.Input;
                oCmd.Parameters["@PaymentTypeID"].Value = cNull.ToDB(oItem.PaymentTypeID);

                oCmd.Parameters.Add("@PaymentDT", NpgsqlDbType.Timestamp);
                oCmd.Parameters["@PaymentDT"].Direction = ParameterDirection.Input;
                oCmd.Parameters["@PaymentDT"].Value = cNull.ToDB(oItem.PaymentDT);

                oCmd.Parameters.Add("@RefNo", NpgsqlDbType.Varchar);
                oCmd.Parameters["@RefNo"].Direction = ParameterDirection.Input;
                oCmd.Parameters["@RefNo"].Value = cNull.ToDB(oItem.RefNo);

                oCmd.Parameters.Add("@Amt", NpgsqlDbType.Numeric);
                oCmd.Parameters["@Amt"].Direction = ParameterDirection.Input;
                // Amt is sent without the cNull conversion, as SavePayment does.
                oCmd.Parameters["@Amt"].Value = oItem.Amt;

                //Audit fileds
                oCmd.Parameters.AddWithValue("@AuditID", Convert.ToInt32(AuditID));
                oCmd.Parameters["@AuditID"].Direction = ParameterDirection.Input;

                // Any exception propagates to the caller, since nothing is caught here.
                oCmd.ExecuteNonQuery();
            }//using (NpgsqlCommand oCmd = new NpgsqlCommand()) // Payment
        }

        public List<cUnInvoicedDR> GetUnpaidUnInvoicedItems(long lClientID, bool bUpdateDT)
        {
            List<cUnInvoicedDR> nonTaxList = new List<cUnInvoicedDR>();
            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                // CreateCommand ties the command to this connection, so no Connection assignment
                // is needed.
                using (NpgsqlCommand oCmd = oConn.CreateCommand())
                {
                    oCmd.CommandText = "usp_UnInvoiced_GetUnpaid";
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.Clear();
                    oCmd.Parameters.AddWithValue("@ClientID", lClientID);
                    oCmd.Parameters.AddWithValue("@UpdateDate", bUpdateDT);
                    // This reader is opened without CloseConnection, so the connection is closed
                    // explicitly after the reader is done.
                    using (NpgsqlDataReader dr = oCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // Each row is mapped by column name through MapToDataTransfer, in the
                            // order the procedure returns the rows.
                            cUnInvoicedDR oNonTaxUnInvoicedItem = MapToDataTransfer(dr);
                            nonTaxList.Add(oNonTaxUnInvoicedItem);
                        }
                        dr.Close();
                    }
                }
                // The state check keeps Close from being called on a connection that is not open.
                if (oConn.State == ConnectionState.Open) oConn.Close();
                oConn.Dispose();
            }
            return nonTaxList;
        }

        /// <summary>
        /// Each column is read only when it is not NULL, so NULL columns leave the cUnInvoicedDR
        /// defaults in place.
        /// </summary>
        private cUnInvoicedDR MapToDataTransfer(NpgsqlDataReader oDataReader)
        {
            // Each column's position is looked up by name twice per row, once for the NULL test
            // and once for the read. A missing column throws IndexOutOfRangeException.
            cUnInvoicedDR oUnInvoicedDR = new cUnInvoicedDR();

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("UnInvoicedID")))
                oUnInvoicedDR.UnInvoicedID = oDataReader.GetInt32(oDataReader.GetOrdinal("UnInvoicedID"));

            // ClientID and VehicleID are read with GetInt64, so those columns must come back as
            // 64-bit integers or the read throws InvalidCastException.
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("ClientID")))
                oUnInvoicedDR.ClientID = oDataReader.GetInt64(oDataReader.GetOrdinal("ClientID"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("FeeID")))
                oUnInvoicedDR.FeeID = oDataReader.GetInt32(oDataReader.GetOrdinal("FeeID"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("AddDT")))
                oUnInvoicedDR.AddDT = oDataReader.GetDateTime(oDataReader.GetOrdinal("AddDT"));

            // PaidDT stays at the data row's default when the column is NULL, so an unpaid item
            // keeps that default value.
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("PaidDT")))
                oUnInvoicedDR.PaidDT = oDataReader.GetDateTime(oDataReader.GetOrdinal("PaidDT"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("BillSeparately")))
                oUnInvoicedDR.BillSeparately = oDataReader.GetBoolean(oDataReader.GetOrdinal("BillSeparately"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("AddBy")))
                oUnInvoicedDR.AddBy = oDataReader.GetInt32(oDataReader.GetOrdinal("AddBy"));

            // PaymentSource is read as a string only when present; a NULL leaves the default
            // untouched.
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("PaymentSource")))
                oUnInvoicedDR.PaymentSource = oDataReader.GetString(oDataReader.GetOrdinal("PaymentSource"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("EffectiveDT")))
                oUnInvoicedDR.EffectiveDT = oDataReader.GetDateTime(oDataReader.GetOrdinal("EffectiveDT"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("VehicleID")))
                oUnInvoicedDR.VehicleID = oDataReader.GetInt64(oDataReader.GetOrdinal("VehicleID"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("UninvoicedTypeID")))
                oUnInvoicedDR.UninvoicedTypeID = oDataReader.GetInt32(oDataReader.GetOrdinal("UninvoicedTypeID"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("RecordSourceTypeID")))
                oUnInvoicedDR.RecordSourceTypeID = oDataReader.GetInt32(oDataReader.GetOrdinal("RecordSourceTypeID"));

            // Quantity is read with GetInt32, so the column must come back as int; a smallint
            // column would throw InvalidCastException.
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("Quantity")))
                oUnInvoicedDR.Quantity = oDataReader.GetInt32(oDataReader.GetOrdinal("Quantity"));

            return oUnInvoicedDR;
        }

        /// <summary>
        /// Reads the stored detail lines for one invoice; the result is empty when the invoice has
        /// none.
        /// </summary>
        public List<cInvoiceDetailDR> GetInvoiceDetails(int iInvoiceID)
        {
            // The list is created first, so a call whose procedure returns no rows yields an empty
            // list.
            List<cInvoiceDetailDR> oInvoiceDetailList = new List<cInvoiceDetailDR>();
            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                // The command is created from the connection, which GetConnectionJur must return
                // already open.
                using (NpgsqlCommand oCmd = oConn.CreateCommand())
                {
                    oCmd.CommandText = "usp_InvoiceDetail_Fetch";
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.Clear();
                    oCmd.Parameters.AddWithValue("@InvoiceID", iInvoiceID);
                    using (NpgsqlDataReader dr = oCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // MapInvoiceDetail leaves the data row's defaults in place for NULL
                            // columns, rather than writing -1.
                            cInvoiceDetailDR oInvoiceDetailDR = MapInvoiceDetail(dr);                            
                            oInvoiceDetailList.Add(oInvoiceDetailDR);
                        }
                        dr.Close();
                    }
                }
                // The connection is closed explicitly because the reader was not opened with
                // CloseConnection.
                if (oConn.State == ConnectionState.Open) oConn.Close();
                oConn.Dispose();
            }
            return oInvoiceDetailList;
        }

        /// <summary>
        /// Maps one stored detail row by column name, reading only the ten columns the save path
        /// writes. A column is assigned only when it is not NULL.
        /// </summary>
        private cInvoiceDetailDR MapInvoiceDetail(NpgsqlDataReader oDataReader)
        {
            cInvoiceDetailDR oInvoiceDetailDR = new cInvoiceDetailDR();

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("InvoiceDetailID")))
                oInvoiceDetailDR.InvoiceDetailID = oDataReader.GetInt32(oDataReader.GetOrdinal("InvoiceDetailID"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("InvoiceID")))
                oInvoiceDetailDR.InvoiceID = oDataReader.GetInt32(oDataReader.GetOrdinal("InvoiceID"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("FeeID")))
                oInvoiceDetailDR.FeeID = oDataReader.GetInt32(oDataReader.GetOrdinal("FeeID"));

            // A NULL description leaves the data row's default, so a later save of this row reads
            // the Length of that default.
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("Description")))
                oInvoiceDetailDR.Description = oDataReader.GetString(oDataReader.GetOrdinal("Description"));

            // Qty is read as a 16-bit value, matching the SmallInt used when it is saved.
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("Qty")))
                oInvoiceDetailDR.Qty = oDataReader.GetInt16(oDataReader.GetOrdinal("Qty"));

            // UnitPrice, BasePrice and Cost are read with GetDecimal, so the columns must be
            // numeric.
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("UnitPrice")))
                oInvoiceDetailDR.UnitPrice = oDataReader.GetDecimal(oDataReader.GetOrdinal("UnitPrice"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("BasePrice")))
                oInvoiceDetailDR.BasePrice = oDataReader.GetDecimal(oDataReader.GetOrdinal("BasePrice"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("Taxed")))
                oInvoiceDetailDR.Taxed = oDataReader.GetBoolean(oDataReader.GetOrdinal("Taxed"));

            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("Cost")))
                oInvoiceDetailDR.Cost = oDataReader.GetDecimal(oDataReader.GetOrdinal("Cost"));

            // UnInvoicedID is the last column read. Columns such as ServiceID or AutoPopulated are
            // not part of this mapping.
            if (!oDataReader.IsDBNull(oDataReader.GetOrdinal("UnInvoicedID")))
                oInvoiceDetailDR.UnInvoicedID = oDataReader.GetInt32(oDataReader.GetOrdinal("UnInvoicedID"));
            

            return oInvoiceDetailDR;
        }

        /// <summary>
        /// Returns one entry per row. A NULL UnInvoicedID repeats the previous row's value, or 0 on
        /// the first row, because the variable is declared outside the loop.
        /// </summary>
        public List<int> GetUnInvoicedItemsFromLastTwoHours(long lClientID)
        {            
            // One entry is added per row returned, so duplicate IDs from the procedure appear more
            // than once in the list.
            List<int> invoicedItems = new List<int>();
            int iInvoicedID = 0;
            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand oCmd = oConn.CreateCommand())
                {
                    oCmd.CommandText = "usp_InvoicedRecordsFromLastTwoHours_Get";
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.Clear();
                    // Only the client ID is sent; the time window is left to the procedure.
                    oCmd.Parameters.AddWithValue("@ClientID", lClientID);
                    using (NpgsqlDataReader dr = oCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {                            
                            // For example, rows with IDs 4, NULL and 7 produce 4, 4 and 7.
                            if (!dr.IsDBNull(dr.GetOrdinal("UnInvoicedID")))                                
                                iInvoicedID = dr.GetInt32(dr.GetOrdinal("UnInvoicedID"));                            
                            invoicedItems.Add(iInvoicedID);
                        }
                        dr.Close();
                    }
                }
                // The connection comes from GetConnectionBase and is closed here once the reader
                // is done.
                if (oConn.State == ConnectionState.Open) oConn.Close();
                oConn.Dispose();
            }
            return invoicedItems;
        }

        /// <summary>
        /// Returns the ServiceID column of each row, one entry per row. A NULL repeats the previous
        /// value, or 0 on the first row.
        /// </summary>
        public int[] GetContractorInvoiceZeroDollarItems(int iLocationID, int iServiceID)
        {
            // The same carry-over rule applies here: rows with ServiceID 3, NULL and 5 produce 3,
            // 3 and 5.
            List<int> contInvItems = new List<int>();
            int iServicePaymentID = 0;
            using (NpgsqlConnection oConn = GetConnectionBase())
            {
                using (NpgsqlCommand oCmd = oConn.CreateCommand())
                {
                    oCmd.CommandText = "usp_ContractorInvoiceZeroDollarItemsGet";
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.Clear();
                    oCmd.Parameters.AddWithValue("@LocationID", iLocationID);
                    // The location and service IDs are sent as ints, typed Integer by
                    // AddWithValue.
                    oCmd.Parameters.AddWithValue("@ServiceID", iServiceID);
                    using (NpgsqlDataReader dr = oCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            if (!dr.IsDBNull(dr.GetOrdinal("ServiceID")))
                                iServicePaymentID = dr.GetInt32(dr.GetOrdinal("ServiceID"));
                            contInvItems.Add(iServicePaymentID);
                        }
                        dr.Close();
                    }
                }
                if (oConn.State == ConnectionState.Open) oConn.Close();
                oConn.Dispose();
            }
            
            // ToArray copies the list into a new array of the same length and order.
            return contInvItems.ToArray();
        }



        /// <summary>
        /// When several rows come back, the last non-NULL date read wins. DateTime.MinValue means
        /// no date was found.
        /// </summary>
        public DateTime GetMaxNextCheckInDate(long lVehicleID, int iWebUserID)
        {
            // MinValue is left in place when the procedure returns no rows or only NULL dates.
            DateTime MaxNextCheckInDate = DateTime.MinValue;

            // Only the date part of the local clock is sent, so the time of day never affects the
            // result.
            DateTime dtCurrentDate = DateTime.Now.Date;

            using (NpgsqlConnection oConn = this.GetConnectionJur())
            {
                using (NpgsqlCommand oCmd = oConn.CreateCommand())
                {
                    oCmd.CommandText = "usp_MaxNextCheckInDate_Get";
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.Clear();
                    oCmd.Parameters.AddWithValue("@VehicleID", lVehicleID);
                    oCmd.Parameters.AddWithValue("@WebUserID", iWebUserID);
                    // The date-only value is sent as @CurrentDate, together with the vehicle and
                    // the web user.
                    oCmd.Parameters.AddWithValue("@CurrentDate", dtCurrentDate);
                    using (NpgsqlDataReader dr = oCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // Each non-NULL row overwrites the previous value. For example, dates
                            // in the order 5 May and then 2 May give 2 May, not the larger one.
                            if (!dr.IsDBNull(dr.GetOrdinal("MaxNextCheckInDate")))
                                MaxNextCheckInDate = dr.GetDateTime(dr.GetOrdinal("MaxNextCheckInDate"));                            
                        }
                        dr.Close();
                    }

                }
                // The connection is closed here because the reader was not opened with
                // CloseConnection.
                if (oConn.State == System.Data.ConnectionState.Open) oConn.Close();
                oConn.Dispose();
            }



            return MaxNextCheckInDate;
        }

        /// <summary>
        /// The last non-NULL date read wins; DateTime.MinValue means none was found. The
        /// dtCurrentDate value computed here is not sent.
        /// </summary>
        public DateTime GetLastNextServiceDate(long lVehicleID, int iJurisdictionID)
        {
            // MinValue is the result when no row carries a date.
            DateTime LastNextServiceDate = DateTime.MinValue;

            DateTime dtCurrentDate = DateTime.Now.Date;

            // This method and GetPAMLastNextServiceDate use GetConnectionBase, while
            // GetMaxNextCheckInDate uses GetConnectionJur.
            using (NpgsqlConnection oConn = this.GetConnectionBase())
            {
                using (NpgsqlCommand oCmd = oConn.CreateCommand())
                {
                    oCmd.CommandText = "usp_LastNextServiceDate_Get";
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.Clear();
                    oCmd.Parameters.AddWithValue("@VehicleID", lVehicleID);
                    // Only the vehicle and jurisdiction are sent to the procedure.
                    oCmd.Parameters.AddWithValue("@JurisdictionID", iJurisdictionID);
                    using (NpgsqlDataReader dr = oCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // Later non-NULL rows replace earlier ones, so the row order set by
                            // the procedure decides the result.
                            if (!dr.IsDBNull(dr.GetOrdinal("LastNextServiceDate")))
                                LastNextServiceDate = dr.GetDateTime(dr.GetOrdinal("LastNextServiceDate"));
                        }
                        dr.Close();
                    }

                }
                if (oConn.State == System.Data.ConnectionState.Open) oConn.Close();
                oConn.Dispose();
            }



            return LastNextServiceDate;
        }
        /// <summary>
        /// Same rules as GetLastNextServiceDate, but keyed by client instead of vehicle.
        /// </summary>
        public DateTime GetPAMLastNextServiceDate(long lClientID, int iJurisdictionID)
        {
            // MinValue means the procedure returned no row with a non-NULL date for this client.
            DateTime LastNextServiceDate = DateTime.MinValue;

            DateTime dtCurrentDate = DateTime.Now.Date;

            using (NpgsqlConnection oConn = this.GetConnectionBase())
            {
                using (NpgsqlCommand oCmd = oConn.CreateCommand())
                {
                    oCmd.CommandText = "usp_LastNextServiceDatePAM_Get";
                    oCmd.CommandType = CommandType.StoredProcedure;
                    oCmd.Parameters.Clear();
                    // The client ID replaces the vehicle ID used by GetLastNextServiceDate; the
                    // jurisdiction is sent the same way.
                    oCmd.Parameters.AddWithValue("@ClientID", lClientID);
                    oCmd.Parameters.AddWithValue("@JurisdictionID", iJurisdictionID);
                    using (NpgsqlDataReader dr = oCmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            // As in the vehicle version, the last non-NULL value read is the one
                            // returned.
                            if (!dr.IsDBNull(dr.GetOrdinal("LastNextServiceDate")))
                                LastNextServiceDate = dr.GetDateTime(dr.GetOrdinal("LastNextServiceDate"));
                        }
                        dr.Close();
                    }

                }
                if (oConn.State == System.Data.ConnectionState.Open) oConn.Close();
                oConn.Dispose();
            }



            return LastNextServiceDate;
        }

        #region Structures
        /// <summary>
        /// Holds column positions looked up once per reader, so each row is read by index, not by
        /// name.
        /// </summary>
        private struct AcctHistOrdinals
        {
            /// <summary>
            /// Each field holds the index GetOrdinal returned for the matching history column.
            /// </summary>
            public int ordTransDT;
            public int ordTrans; // hardcoded to "invoice" || "payment' || "adjustent"
            public int ordInvoiceNumber;
            public int ordInvoiceID;        // InvoiceID -or- Payment.PaymentId
            public int ordInvoiceAmt;
            public int ordCreditAmt;
            public int ordRefundAmt;
            public int ordDebitAmt;
            public int ordVoid;            // Only used for Invoice records
            public int ordPaymentType;     // Only usued for Payment records
            public int ordRefNo;           //  "
            public int ordPmtAmt;          //  "
            public int ordReportID;
        }

        /// <summary>
        /// Holds the column positions for the default detail rows read by GetInvoiceDefaults,
        /// filled once per reader before the row loop.
        /// </summary>
        private struct InvoiceDetailOrdinals
        {
            public int ordInvoiceDetailID;
            public int ordInvoiceID;
            public int ordFeeID;
            public int ordServiceID;
            public int ordDescription;
            public int ordQty;
            public int ordUnitPrice;
            public int ordBasePrice;
            public int ordTaxed;
            public int ordCost;
            public int ordFeeServiceID;
            /// <summary>
            /// This field stores the position of the AutoPopulated column under the spelling used
            /// in GetInvoiceDefaults.
            /// </summary>
            public int ordAutoPopluated;
            public int ordQuantityLinked;
        }

        /// <summary>
        /// Shared by GetInvoice_ListByLocation and GetInvoice_ByInvoiceID, so both fill the same
        /// ten fields from identically named columns.
        /// </summary>
        private struct InvoiceList_LocationOrdinals
        {
            public int ordInvoiceID;
            public int ordVoid;
            public int ordFirstName;
            public int ordMiddleName;
            public int ordLastName;
            public int ordApptTime;
            public int ordInvoiceNumber;
            /// <summary>
            /// This field has no "ord" prefix, but it still holds a column position, not a report
            /// ID.
            /// </summary>
            public int ReportID;
            public int ordNote;
            public int ordInvoiceAmt;
        }
        /// <summary>
        /// Holds the twelve column positions used by GetInvoiceIncompleteList and read by
        /// PopulateInvoice_ListIncomplete.
        /// </summary>
        private struct Invoice_ListIncompleteOrdinals
        {
            public int ordInvoiceID;
            public int ordInvoiceNumber;
            public int ordInvoiceAmt;
            public int ordInvoiceDate;
            public int ordAppointmentID;
            public int ordServiceID;
            public int ordPaidToDt;
            public int ordNextMonitorDate;
            public int ordServiceDescription;
            public int ordOdometer;
            public int ordSerialNumber;
            /// <summary>
            /// Named with the same InvoiceSnaphotID spelling as the result column it indexes.
            /// </summary>
            public int ordInvoiceSnaphotID;
        }
        #endregion
    }

}
