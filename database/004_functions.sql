-- The stored procedures the managers call, as PostgreSQL functions in their plainest working form.
-- Npgsql calls a StoredProcedure command as SELECT * FROM name("Param" := $1, ...): names are unquoted (folded to
-- lower case), parameters keep the call sites' names without '@', result columns the names the readers ask for;
-- output parameters come back as the columns of the one row returned.
SET ROLE plus;
SET search_path = dbo;
DO $$ DECLARE r record; BEGIN
  FOR r IN SELECT p.oid::regprocedure AS f FROM pg_proc p JOIN pg_namespace n ON n.oid = p.pronamespace WHERE n.nspname = 'dbo'
  LOOP EXECUTE 'DROP FUNCTION ' || r.f || ' CASCADE'; END LOOP; END $$;

------------------------------------------------------------------------------------------------ invoicing
CREATE FUNCTION usp_invoice_save(INOUT "InvoiceID" integer, "AppointmentID" integer, "InvoiceDate" timestamp,
    "InvoiceNumber" bigint, "InvoiceAmt" numeric, "NonTaxAmt" numeric, "TaxableAmt" numeric, "TotalTax" numeric,
    "SecTax" numeric, "PrevBal" numeric, "PaidToDT" timestamp, "Note" text, "Void" boolean, "LocationID" integer,
    "ServiceID" integer, "VehicleID" bigint, "ClientID" bigint, "Odometer" integer, "DaysSold" integer,
    "OfflineSave" boolean, "AuditID" integer) LANGUAGE plpgsql AS $$
BEGIN
  IF coalesce("InvoiceID", 0) > 0 THEN
    UPDATE invoice SET appointmentid = "AppointmentID", invoicedate = coalesce("InvoiceDate", invoicedate),
      invoicenumber = "InvoiceNumber", invoiceamt = coalesce("InvoiceAmt", 0), nontaxamt = coalesce("NonTaxAmt", 0),
      taxableamt = coalesce("TaxableAmt", 0), totaltax = coalesce("TotalTax", 0), sectax = coalesce("SecTax", 0),
      prevbal = coalesce("PrevBal", 0), paidtodt = "PaidToDT", note = "Note", void = coalesce("Void", false),
      locationid = "LocationID", serviceid = "ServiceID", vehicleid = "VehicleID", clientid = "ClientID",
      odometer = "Odometer", dayssold = "DaysSold", offlinesave = coalesce("OfflineSave", false),
      modby = "AuditID", moddt = now()
    WHERE invoiceid = "InvoiceID";
  ELSE
    INSERT INTO invoice (appointmentid, invoicedate, invoicenumber, invoiceamt, nontaxamt, taxableamt, totaltax, sectax,
      prevbal, paidtodt, note, void, locationid, serviceid, vehicleid, clientid, odometer, dayssold, offlinesave,
      addby, modby)
    VALUES ("AppointmentID", coalesce("InvoiceDate", now()), "InvoiceNumber", coalesce("InvoiceAmt", 0),
      coalesce("NonTaxAmt", 0), coalesce("TaxableAmt", 0), coalesce("TotalTax", 0), coalesce("SecTax", 0),
      coalesce("PrevBal", 0), "PaidToDT", "Note", coalesce("Void", false), "LocationID", "ServiceID", "VehicleID",
      "ClientID", "Odometer", "DaysSold", coalesce("OfflineSave", false), "AuditID", "AuditID")
    RETURNING invoiceid INTO "InvoiceID";
  END IF;
END $$;

CREATE FUNCTION usp_invoicedetail_save(INOUT "InvoiceDetailID" integer, "InvoiceID" integer, "FeeID" integer,
    "Description" text, "Qty" integer, "UnitPrice" numeric, "BasePrice" numeric, "Taxed" boolean, "AuditID" integer,
    "Cost" numeric, "UnInvoicedID" integer) LANGUAGE plpgsql AS $$
BEGIN
  IF coalesce("InvoiceDetailID", 0) > 0 THEN
    UPDATE invoicedetail SET invoiceid = "InvoiceID", feeid = "FeeID", description = "Description", qty = "Qty",
      unitprice = "UnitPrice", baseprice = "BasePrice", taxed = "Taxed", cost = "Cost", uninvoicedid = "UnInvoicedID",
      modby = "AuditID", moddt = now()
    WHERE invoicedetailid = "InvoiceDetailID";
  ELSE
    INSERT INTO invoicedetail (invoiceid, feeid, description, qty, unitprice, baseprice, taxed, cost, uninvoicedid, addby, modby)
    VALUES ("InvoiceID", "FeeID", "Description", "Qty", "UnitPrice", "BasePrice", "Taxed", "Cost", "UnInvoicedID", "AuditID", "AuditID")
    RETURNING invoicedetailid INTO "InvoiceDetailID";
  END IF;
  -- An un-invoiced item billed on this invoice is now invoiced.
  UPDATE uninvoiced SET invoiceid = "InvoiceID" WHERE uninvoicedid = "UnInvoicedID";
END $$;

CREATE FUNCTION usp_payment_save(INOUT "PaymentID" integer, "InvoiceID" integer, "PaymentTypeID" integer,
    "PaymentDT" timestamp, "RefNo" text, "Amt" numeric, "AuditID" integer) LANGUAGE plpgsql AS $$
BEGIN
  IF coalesce("PaymentID", 0) > 0 THEN
    UPDATE payment SET invoiceid = "InvoiceID", paymenttypeid = "PaymentTypeID", paymentdt = coalesce("PaymentDT", paymentdt),
      refno = "RefNo", amt = coalesce("Amt", 0), modby = "AuditID", moddt = now()
    WHERE paymentid = "PaymentID";
  ELSE
    INSERT INTO payment (invoiceid, paymenttypeid, paymentdt, refno, amt, addby, modby)
    VALUES ("InvoiceID", "PaymentTypeID", coalesce("PaymentDT", now()), "RefNo", coalesce("Amt", 0), "AuditID", "AuditID")
    RETURNING paymentid INTO "PaymentID";
  END IF;
END $$;

CREATE FUNCTION usp_adjustment_save(INOUT "AdjustmentID" integer, "InvoiceID" integer, "AdjustmentTypeID" integer,
    "AdjustmentDT" timestamp, "Note" text, "Amt" numeric, "AuditID" integer) LANGUAGE plpgsql AS $$
BEGIN
  IF coalesce("AdjustmentID", 0) > 0 THEN
    UPDATE adjustment SET invoiceid = "InvoiceID", adjustmenttypeid = "AdjustmentTypeID",
      adjustmentdt = coalesce("AdjustmentDT", adjustmentdt), note = "Note", amt = coalesce("Amt", 0), modby = "AuditID", moddt = now()
    WHERE adjustmentid = "AdjustmentID";
  ELSE
    INSERT INTO adjustment (invoiceid, adjustmenttypeid, adjustmentdt, note, amt, addby, modby)
    VALUES ("InvoiceID", "AdjustmentTypeID", coalesce("AdjustmentDT", now()), "Note", coalesce("Amt", 0), "AuditID", "AuditID")
    RETURNING adjustmentid INTO "AdjustmentID";
  END IF;
END $$;

CREATE FUNCTION usp_invoicetax_save(INOUT "InvoiceTaxID" integer, "InvoiceID" integer, "TaxRegionID" integer,
    "Amt" numeric, "AuditID" integer) LANGUAGE plpgsql AS $$
BEGIN
  IF coalesce("InvoiceTaxID", 0) > 0 THEN
    UPDATE invoicetax SET invoiceid = "InvoiceID", taxregionid = "TaxRegionID", amt = coalesce("Amt", 0), modby = "AuditID", moddt = now()
    WHERE invoicetaxid = "InvoiceTaxID";
  ELSE
    INSERT INTO invoicetax (invoiceid, taxregionid, amt, addby, modby)
    VALUES ("InvoiceID", "TaxRegionID", coalesce("Amt", 0), "AuditID", "AuditID")
    RETURNING invoicetaxid INTO "InvoiceTaxID";
  END IF;
END $$;

-- The client's balance: what the client's non-void invoices charge less what was paid and adjusted on them.
CREATE FUNCTION clientbalance("ClientID" bigint) RETURNS numeric LANGUAGE sql STABLE AS $$
  SELECT coalesce(sum(i.invoiceamt), 0)
       - coalesce((SELECT sum(p.amt) FROM payment p JOIN invoice x ON x.invoiceid = p.invoiceid
                   WHERE x.clientid = $1 AND NOT x.void), 0)
       - coalesce((SELECT sum(a.amt) FROM adjustment a JOIN invoice x ON x.invoiceid = a.invoiceid
                   WHERE x.clientid = $1 AND NOT x.void), 0)
  FROM invoice i WHERE i.clientid = $1 AND NOT i.void $$;

CREATE FUNCTION usp_invoice_makesnapshot("InvoiceID" integer, "Revision" integer, "SerialNum" text,
    "VehicleID" bigint, "NextServiceDate" timestamp) RETURNS void LANGUAGE sql AS $$
  INSERT INTO invoicesnapshot (invoiceid, revision, serialnum, clientid, vehicleid, nextservicedate, balance)
  SELECT $1, $2, $3, i.clientid, $4, $5, clientbalance(i.clientid) FROM invoice i WHERE i.invoiceid = $1 $$;

CREATE FUNCTION usp_mmu_invoice_makesnapshot("InvoiceID" integer, "Revision" integer, "SerialNum" text,
    "ClientID" bigint, "NextServiceDate" timestamp) RETURNS void LANGUAGE sql AS $$
  INSERT INTO invoicesnapshot (invoiceid, revision, serialnum, clientid, vehicleid, nextservicedate, balance)
  SELECT $1, $2, $3, $4, NULL, $5, clientbalance($4) $$;

CREATE FUNCTION usp_invoice_listhistory("ClientID" bigint, "GetOtherJurs" boolean)
RETURNS TABLE("TransDT" timestamp, "Trans" text, "InvoiceNumber" bigint, "InvoiceID" integer, "InvoiceAmt" numeric,
  "CreditAmt" numeric, "RefundAmt" numeric, "DebitAmt" numeric, "Void" integer, "PaymentType" text, "RefNo" text,
  "PmtAmt" numeric, "ReportID" integer) LANGUAGE sql AS $$
  SELECT i.invoicedate, 'invoice', i.invoicenumber, i.invoiceid, i.invoiceamt, NULL::numeric, NULL::numeric,
         NULL::numeric, i.void::integer, NULL::text, NULL::text, NULL::numeric, NULL::integer
  FROM invoice i WHERE i.clientid = $1
  UNION ALL
  SELECT p.paymentdt, 'payment', i.invoicenumber, p.paymentid, NULL, CASE WHEN p.amt >= 0 THEN p.amt END,
         CASE WHEN p.amt < 0 THEN -p.amt END, NULL, NULL, t.description, p.refno, p.amt, NULL
  FROM payment p JOIN invoice i ON i.invoiceid = p.invoiceid LEFT JOIN paymenttype t ON t.paymenttypeid = p.paymenttypeid
  WHERE i.clientid = $1
  UNION ALL
  SELECT a.adjustmentdt, 'adjustment', i.invoicenumber, a.adjustmentid, NULL, CASE WHEN a.amt >= 0 THEN a.amt END, NULL,
         CASE WHEN a.amt < 0 THEN -a.amt END, NULL, NULL, a.note, NULL, NULL
  FROM adjustment a JOIN invoice i ON i.invoiceid = a.invoiceid WHERE i.clientid = $1
  ORDER BY 1 $$;

-- Default lines for a new invoice: the fees of the client's fee group for the service.
CREATE FUNCTION usp_invoicedetail_defaults("AppointmentID" integer, "VehicleID" bigint, "ServiceID" integer,
    "JurisdictionID" integer, "ClientID" bigint)
RETURNS TABLE("InvoiceDetailID" integer, "InvoiceID" integer, "FeeID" integer, "ServiceID" integer, "Description" text,
  "Qty" smallint, "UnitPrice" numeric, "BasePrice" numeric, "Taxed" boolean, "Cost" numeric, "FeeServiceID" integer,
  "AutoPopulated" boolean, "QuantityLinked" boolean) LANGUAGE sql AS $$
  SELECT NULL::integer, NULL::integer, f.feeid, $3, f.description, f.qty, f.amount, coalesce(f.baseprice, f.amount), f.taxed,
         f.cost, f.serviceid, f.autopopulated, f.quantitylinked
  FROM fee f
  WHERE f.serviceid = coalesce(nullif($3, 0), (SELECT a.serviceid FROM appointment a WHERE a.appointmentid = $1))
    AND f.feegroupid = (SELECT c.feegroupid FROM client c
                        WHERE c.clientid = coalesce(nullif($5, 0), (SELECT v.clientid FROM vehicle v WHERE v.vehicleid = $2)))
  ORDER BY f.feeid $$;

CREATE FUNCTION usp_invoice_listlocation("LocationID" integer, "CurrentPage" integer, "PageSize" integer)
RETURNS TABLE("InvoiceID" integer, "Void" boolean, "FirstName" text, "MidName" text, "LastName" text, "ApptTime" timestamp,
  "InvoiceNumber" bigint, "ReportID" integer, "Note" text, "InvoiceAmt" numeric) LANGUAGE sql AS $$
  SELECT i.invoiceid, i.void, c.firstname, c.midname, c.lastname, a.begindt, i.invoicenumber, NULL::integer, i.note, i.invoiceamt
  FROM invoice i LEFT JOIN client c ON c.clientid = i.clientid LEFT JOIN appointment a ON a.appointmentid = i.appointmentid
  WHERE i.locationid = $1 ORDER BY i.invoicedate DESC, i.invoiceid DESC
  LIMIT greatest($3, 1) OFFSET greatest($2 - 1, 0) * greatest($3, 1) $$;

CREATE FUNCTION usp_invoice_byinvoiceid("InvoiceID" integer)
RETURNS TABLE("InvoiceID" integer, "Void" boolean, "FirstName" text, "MidName" text, "LastName" text, "ApptTime" timestamp,
  "InvoiceNumber" bigint, "ReportID" integer, "Note" text, "InvoiceAmt" numeric) LANGUAGE sql AS $$
  SELECT i.invoiceid, i.void, c.firstname, c.midname, c.lastname, a.begindt, i.invoicenumber, NULL::integer, i.note, i.invoiceamt
  FROM invoice i LEFT JOIN client c ON c.clientid = i.clientid LEFT JOIN appointment a ON a.appointmentid = i.appointmentid
  WHERE i.invoiceid = $1 $$;

CREATE FUNCTION usp_invoice_void("InvoiceID" integer, "VoidReason" text, "AuditID" integer) RETURNS void LANGUAGE sql AS $$
  UPDATE invoice SET void = true, voidreason = $2, modby = $3, moddt = now() WHERE invoiceid = $1 $$;

CREATE FUNCTION usp_invoice_unvoid("InvoiceID" integer, "AuditID" integer) RETURNS void LANGUAGE sql AS $$
  UPDATE invoice SET void = false, voidreason = NULL, modby = $2, moddt = now() WHERE invoiceid = $1 $$;

CREATE FUNCTION usp_invoice_getserviceinfo("InvoiceID" integer, OUT "AppointmentID" integer, OUT "ClientID" bigint,
    OUT "VehicleID" bigint, OUT "ServiceID" integer, OUT "PaidToDate" timestamp, OUT "NextMonitorDate" timestamp)
LANGUAGE sql AS $$
  SELECT i.appointmentid, i.clientid, i.vehicleid, i.serviceid, i.paidtodt,
         (SELECT s.nextservicedate FROM invoicesnapshot s WHERE s.invoiceid = i.invoiceid ORDER BY s.invoicesnaphotid DESC LIMIT 1)
  FROM invoice i WHERE i.invoiceid = $1 $$;

CREATE FUNCTION usp_invoice_getnewinvoicedata("AppointmentID" integer, "ClientID" bigint, INOUT "VehicleID" bigint,
    OUT "PrevBal" numeric, OUT "PaidToDT" timestamp, OUT "NextMonitorDate" timestamp, OUT "NextAppointmentDT" timestamp,
    OUT "ServiceDescription" text, OUT "NextAppointmentID" integer, OUT "ProgEOPEligibleDate" timestamp,
    OUT "MonitorDiscount" integer, OUT "ProtPlan" boolean, OUT "HomeLocationID" integer, OUT "Indigent" boolean,
    OUT "ProgramTypeID" integer, OUT "Indian" boolean) LANGUAGE plpgsql AS $$
DECLARE c client%ROWTYPE; a appointment%ROWTYPE;
BEGIN
  SELECT * INTO a FROM appointment WHERE appointmentid = "AppointmentID";
  "VehicleID" := coalesce(nullif("VehicleID", 0), a.vehicleid);
  SELECT * INTO c FROM client WHERE clientid = coalesce(nullif("ClientID", 0), a.clientid,
                                                        (SELECT v.clientid FROM vehicle v WHERE v.vehicleid = "VehicleID"));
  "PrevBal" := clientbalance(c.clientid);
  SELECT v.paidtodt INTO "PaidToDT" FROM vehicle v WHERE v.vehicleid = "VehicleID";
  SELECT s.nextservicedate INTO "NextMonitorDate" FROM invoicesnapshot s WHERE s.vehicleid = "VehicleID"
    ORDER BY s.invoicesnaphotid DESC LIMIT 1;
  SELECT n.appointmentid, n.begindt INTO "NextAppointmentID", "NextAppointmentDT" FROM appointment n
    WHERE n.vehicleid = "VehicleID" AND n.begindt > coalesce(a.begindt, now()) ORDER BY n.begindt LIMIT 1;
  SELECT s.description INTO "ServiceDescription" FROM service s WHERE s.serviceid = a.serviceid;
  "ProgEOPEligibleDate" := c.progeopeligibledate; "MonitorDiscount" := c.monitordiscount; "ProtPlan" := c.protplan;
  "HomeLocationID" := c.locationid; "Indigent" := c.indigent; "ProgramTypeID" := c.programtypeid;
  "Indian" := coalesce(c.indiannum, '') <> '';
END $$;

CREATE FUNCTION usp_invoice_listincomplete("VehicleID" bigint, "NoComm" boolean)
RETURNS TABLE("InvoiceID" integer, "InvoiceNumber" bigint, "InvoiceAmt" numeric, "InvoiceDate" timestamp,
  "AppointmentID" integer, "ServiceID" integer, "PaidToDt" timestamp, "NextMonitorDate" timestamp,
  "ServiceDescription" text, "Odometer" integer, "SerialNumber" text, "InvoiceSnaphotID" integer) LANGUAGE sql AS $$
  -- Incomplete: an invoice not void whose vehicle-based snapshot is missing.
  SELECT i.invoiceid, i.invoicenumber, i.invoiceamt, i.invoicedate, i.appointmentid, i.serviceid, i.paidtodt,
         NULL::timestamp, s.description, i.odometer, NULL::text, NULL::integer
  FROM invoice i LEFT JOIN service s ON s.serviceid = i.serviceid
  WHERE i.vehicleid = $1 AND NOT i.void
    AND NOT EXISTS (SELECT 1 FROM invoicesnapshot n WHERE n.invoiceid = i.invoiceid AND n.vehicleid IS NOT NULL)
  ORDER BY i.invoicedate $$;

CREATE FUNCTION usp_invoice_getnextnum("AppointmentID" integer, "ClientID" bigint, "LocationID" integer,
    OUT "InvoiceNum" integer) LANGUAGE sql AS $$
  UPDATE location SET nextinvoicenum = nextinvoicenum + 1 WHERE locationid = $3 RETURNING nextinvoicenum - 1 $$;

CREATE FUNCTION usp_ctreport_save("CTReportID" integer, "EventlogID" integer, "ClientID" bigint, "ViolationDT" timestamp,
    "CTViolationTypeID" text, "AddBy" integer) RETURNS void LANGUAGE sql AS $$
  INSERT INTO ctreport (eventlogid, clientid, violationdt, ctviolationtypeid, addby, adddt, dlstate, dlnum, lastname, firstname, midname, dob)
  SELECT nullif($2, 0), $3, $4, $5, $6, now(), c.dlstate, c.dlnum, c.lastname, c.firstname, c.midname, c.dob
  FROM (SELECT $3 AS id) k LEFT JOIN client c ON c.clientid = k.id $$;

CREATE FUNCTION usp_contractorinvoice_save(OUT "ContractorInvoiceID" integer, "ClientID" bigint, "VehicleID" bigint,
    "LocationID" integer, "ServiceDate" timestamp, "ServiceID" integer, "WebUserID" integer) LANGUAGE sql AS $$
  INSERT INTO contractorinvoice (clientid, vehicleid, locationid, servicedate, serviceid, addby, modby)
  VALUES ($1, $2, $3, $4, $5, $6, $6) RETURNING contractorinvoiceid $$;

CREATE FUNCTION usp_contractorinvoicedetail_ins("ContractorInvoiceID" integer, "UnitPrice" numeric, "Description" text,
    "Qty" integer, "ServicePaymentID" integer, "WebUserID" integer) RETURNS void LANGUAGE sql AS $$
  INSERT INTO contractorinvoicedetail (contractorinvoiceid, unitprice, description, qty, servicepaymentid, addby)
  VALUES ($1, $2, $3, $4, $5, $6) $$;

CREATE FUNCTION usp_contractorinvoicezerodollaritemsget("LocationID" integer, "ServiceID" integer)
RETURNS TABLE("ServiceID" integer) LANGUAGE sql AS $$
  SELECT z.serviceid FROM contractorinvoicezerodollar z WHERE z.locationid = $1 AND z.serviceid = $2 $$;

-- Charges for missed appointments: un-invoiced items of the missed-appointment type not yet invoiced.
CREATE FUNCTION usp_missedapptchargebalance("ClientID" bigint) RETURNS numeric LANGUAGE sql AS $$
  SELECT coalesce(sum(f.amount * u.quantity), 0) FROM uninvoiced u JOIN fee f ON f.feeid = u.feeid
  JOIN service s ON s.serviceid = f.serviceid
  WHERE u.clientid = $1 AND u.invoiceid IS NULL AND u.paiddt IS NULL AND s.description ILIKE '%missed%' $$;

CREATE FUNCTION usp_uninvoiced_getunpaid("ClientID" bigint, "UpdateDate" boolean)
RETURNS TABLE("UnInvoicedID" integer, clientid bigint, "FeeID" integer, "AddDT" timestamp, "PaidDT" timestamp,
  "BillSeparately" boolean, "AddBy" integer, "PaymentSource" text, "EffectiveDT" timestamp, "VehicleID" bigint,
  "UninvoicedTypeID" integer, "RecordSourceTypeID" integer, "Quantity" integer) LANGUAGE plpgsql AS $$
BEGIN
  IF "UpdateDate" THEN
    UPDATE uninvoiced SET updatedt = now() WHERE clientid = "ClientID" AND paiddt IS NULL AND invoiceid IS NULL;
  END IF;
  RETURN QUERY SELECT u.uninvoicedid, u.clientid, u.feeid, u.adddt, u.paiddt, u.billseparately, u.addby, u.paymentsource,
    u.effectivedt, u.vehicleid, u.uninvoicedtypeid, u.recordsourcetypeid, u.quantity
  FROM uninvoiced u WHERE u.clientid = "ClientID" AND u.paiddt IS NULL AND u.invoiceid IS NULL ORDER BY u.uninvoicedid;
END $$;

CREATE FUNCTION usp_invoicedetail_fetch("InvoiceID" integer)
RETURNS TABLE("InvoiceDetailID" integer, "InvoiceID" integer, "FeeID" integer, "Description" text, "Qty" smallint,
  "UnitPrice" numeric, "BasePrice" numeric, "Taxed" boolean, "Cost" numeric, "UnInvoicedID" integer) LANGUAGE sql AS $$
  SELECT d.invoicedetailid, d.invoiceid, d.feeid, d.description, d.qty, d.unitprice, d.baseprice, d.taxed, d.cost, d.uninvoicedid
  FROM invoicedetail d WHERE d.invoiceid = $1 ORDER BY d.invoicedetailid $$;

CREATE FUNCTION usp_invoicedrecordsfromlasttwohours_get("ClientID" bigint) RETURNS TABLE("UnInvoicedID" integer) LANGUAGE sql AS $$
  SELECT d.uninvoicedid FROM invoicedetail d JOIN invoice i ON i.invoiceid = d.invoiceid
  WHERE i.clientid = $1 AND d.uninvoicedid IS NOT NULL AND i.adddt >= now() - interval '2 hours' $$;

CREATE FUNCTION usp_maxnextcheckindate_get("VehicleID" bigint, "WebUserID" integer, "CurrentDate" timestamp)
RETURNS TABLE("MaxNextCheckInDate" timestamp) LANGUAGE sql AS $$
  SELECT max(a.begindt) FROM appointment a WHERE a.vehicleid = $1 AND a.begindt >= $3 $$;

CREATE FUNCTION usp_lastnextservicedate_get("VehicleID" bigint, "JurisdictionID" integer)
RETURNS TABLE("LastNextServiceDate" timestamp) LANGUAGE sql AS $$
  SELECT s.nextservicedate FROM invoicesnapshot s WHERE s.vehicleid = $1 ORDER BY s.invoicesnaphotid DESC LIMIT 1 $$;

CREATE FUNCTION usp_lastnextservicedatepam_get("ClientID" bigint, "JurisdictionID" integer)
RETURNS TABLE("LastNextServiceDate" timestamp) LANGUAGE sql AS $$
  SELECT s.nextservicedate FROM invoicesnapshot s WHERE s.clientid = $1 ORDER BY s.invoicesnaphotid DESC LIMIT 1 $$;

CREATE FUNCTION usp_uninvoicedinsert_client("ClientID" bigint, "VehicleID" bigint, "FeeID" integer,
    "BillSeparately" boolean, "AddBy" integer) RETURNS void LANGUAGE sql AS $$
  INSERT INTO uninvoiced (clientid, vehicleid, feeid, billseparately, addby) VALUES ($1, nullif($2, 0), $3, $4, $5) $$;

------------------------------------------------------------------------------------------------ clients
-- Every insert and update of a client is kept in clientaudit.
CREATE FUNCTION trg_client_audit() RETURNS trigger LANGUAGE plpgsql AS $$
BEGIN
  INSERT INTO clientaudit SELECT (NEW).*, nextval(pg_get_serial_sequence('clientaudit', 'clientauditid')), now(), current_user, inet_client_addr()::text;
  RETURN NEW;
END $$;
DROP TRIGGER IF EXISTS client_audit ON client;
CREATE TRIGGER client_audit AFTER INSERT OR UPDATE ON client FOR EACH ROW EXECUTE FUNCTION trg_client_audit();

CREATE FUNCTION usp_clientaudit_byclientid("ClientID" bigint, "LocationID" integer)
RETURNS SETOF uvw_clientaudit LANGUAGE sql AS $$
  SELECT * FROM uvw_clientaudit a WHERE a.clientid = $1 ORDER BY a.auditdt, a.clientauditid $$;

CREATE FUNCTION usp_clientcomment_listclient("ClientID" bigint, "GetOtherJurs" boolean)
RETURNS TABLE("ClientCommentID" integer, "Comments" text, "CommentDT" timestamp, "Source" text, "Trans" text,
  "AddBy" integer, "FirstName" text, "LastName" text, "JurisdictionID" integer) LANGUAGE sql AS $$
  SELECT c.clientcommentid, c.comments, c.adddt, 'Comment', 'Comment', c.addby, w.firstname, w.lastname,
         (SELECT l.jurisdictionid FROM client k JOIN location l ON l.locationid = k.locationid WHERE k.clientid = c.clientid)
  FROM clientcomment c LEFT JOIN webuser w ON w.webuserid = c.addby
  WHERE c.clientid = $1 ORDER BY c.issticky DESC, c.adddt DESC $$;

CREATE FUNCTION usp_clientmissedinstallnotes("ClientID" bigint)
RETURNS TABLE("ClientCommentID" integer, "Comments" text, "CommentDT" timestamp, "AddByFirstName" text, "AddByLastName" text)
LANGUAGE sql AS $$
  SELECT c.clientcommentid, c.comments, c.adddt, w.firstname, w.lastname
  FROM clientcomment c LEFT JOIN webuser w ON w.webuserid = c.addby
  WHERE c.clientid = $1 AND c.comments ILIKE '%missed install%' ORDER BY c.adddt DESC $$;

CREATE FUNCTION usp_clientcomment_save("ClientCommentID" integer, "ClientID" bigint, "Comments" text, "AuditID" integer,
    "LocalTime" timestamp, "ClientCommentTypeID" integer, "PublicComment" boolean, "IsSticky" boolean)
RETURNS integer LANGUAGE plpgsql AS $$
DECLARE id integer := "ClientCommentID";
BEGIN
  IF coalesce(id, 0) > 0 THEN
    UPDATE clientcomment SET comments = "Comments", modby = "AuditID", moddt = coalesce("LocalTime", now()),
      clientcommenttypeid = "ClientCommentTypeID", publiccomment = coalesce("PublicComment", false), issticky = coalesce("IsSticky", false)
    WHERE clientcommentid = id;
  ELSE
    INSERT INTO clientcomment (clientid, comments, addby, adddt, modby, moddt, clientcommenttypeid, publiccomment, issticky)
    VALUES ("ClientID", "Comments", "AuditID", coalesce("LocalTime", now()), "AuditID", coalesce("LocalTime", now()),
            "ClientCommentTypeID", coalesce("PublicComment", false), coalesce("IsSticky", false))
    RETURNING clientcommentid INTO id;
  END IF;
  RETURN id;
END $$;

CREATE FUNCTION usp_clientactivity("LanguageID" integer, "LocationID" integer, "BeginDT" timestamp, "EndDT" timestamp)
RETURNS TABLE("LocationID" integer, "BeginDT" timestamp, "ClientID" bigint, "ClientName" text, "ServiceDescription" text,
  "AppointmentStatusDescription" text, "EventlogID" integer, "InvoiceID" integer, "Serial" text, "ViolationCount" integer,
  "MonitorCount" integer) LANGUAGE sql AS $$
  SELECT b.locationid, a.begindt, c.clientid, concat_ws(' ', c.firstname, c.lastname), s.description, st.description,
         (SELECT max(e.eventlogid) FROM eventlog e WHERE e.appointmentid = a.appointmentid),
         (SELECT max(i.invoiceid) FROM invoice i WHERE i.appointmentid = a.appointmentid),
         (SELECT u.serial FROM install n JOIN unit u ON u.unitid = n.unitid WHERE n.vehicleid = a.vehicleid AND n.remdate IS NULL LIMIT 1),
         (SELECT count(*)::integer FROM eventlog e JOIN eventlogdetail d ON d.eventlogid = e.eventlogid
           WHERE e.appointmentid = a.appointmentid AND d.violation),
         (SELECT count(*)::integer FROM appointment m WHERE m.vehicleid = a.vehicleid AND m.begindt <= a.begindt)
  FROM appointment a JOIN bay b ON b.bayid = a.bayid LEFT JOIN vehicle v ON v.vehicleid = a.vehicleid LEFT JOIN client c ON c.clientid = v.clientid
  LEFT JOIN service s ON s.serviceid = a.serviceid LEFT JOIN appointmentstatus st ON st.appointmentstatusid = a.appointmentstatusid
  WHERE b.locationid = $2 AND a.begindt >= $3 AND a.begindt < $4 ORDER BY a.begindt $$;

CREATE FUNCTION usp_clientactivity_mmu("LanguageID" integer, "LocationID" integer, "BeginDT" timestamp, "EndDT" timestamp)
RETURNS TABLE("LocationID" integer, "BeginDT" timestamp, "ClientID" bigint, "ClientName" text, "ServiceDescription" text,
  "AppointmentStatusDescription" text, "EventlogID" integer, "InvoiceID" integer, "Serial" text, "ViolationCount" integer,
  "MonitorCount" integer) LANGUAGE sql AS $$
  SELECT b.locationid, a.begindt, c.clientid, concat_ws(' ', c.firstname, c.lastname), s.description, st.description,
         NULL::integer, (SELECT max(i.invoiceid) FROM invoice i WHERE i.appointmentid = a.appointmentid),
         (SELECT u.serial FROM mmuinstall n JOIN unit u ON u.unitid = n.unitid WHERE n.clientid = c.clientid AND n.remdate IS NULL LIMIT 1),
         0, (SELECT count(*)::integer FROM appointment m WHERE m.clientid = c.clientid AND m.begindt <= a.begindt)
  FROM appointment a JOIN bay b ON b.bayid = a.bayid JOIN client c ON c.clientid = a.clientid
  LEFT JOIN service s ON s.serviceid = a.serviceid LEFT JOIN appointmentstatus st ON st.appointmentstatusid = a.appointmentstatusid
  WHERE b.locationid = $2 AND a.begindt >= $3 AND a.begindt < $4 AND a.vehicleid IS NULL ORDER BY a.begindt $$;

CREATE FUNCTION usp_clientmmustatus_get("ClientID" bigint, OUT "MMUStatus" text) LANGUAGE sql AS $$
  SELECT CASE WHEN EXISTS (SELECT 1 FROM mmuinstall m WHERE m.clientid = $1 AND m.remdate IS NULL) THEN 'Installed'
              WHEN EXISTS (SELECT 1 FROM mmuinstall m WHERE m.clientid = $1) THEN 'Removed' ELSE 'None' END $$;

CREATE FUNCTION usp_mmuinstallhistorybyclientid_get("ClientID" bigint)
RETURNS TABLE("MMUInstallID" integer, "AddBy" integer, "AddDT" timestamp, "Clientid" bigint, "InstDate" timestamp,
  "ModBy" integer, "ModDt" timestamp, "NextSvcDT" timestamp, "RemDate" timestamp, "UnitID" integer, "UnitTypeID" integer,
  "UnitTypeDescription" text, "Serial" text, "IsSampleHead" boolean, "RevIDInfo" text) LANGUAGE sql AS $$
  SELECT m.mmuinstallid, m.addby, m.adddt, m.clientid, m.instdate, m.modby, m.moddt, m.nextsvcdt, m.remdate, m.unitid,
         u.unittypeid, t.description, u.serial, coalesce(t.issamplehead, false), u.comment
  FROM mmuinstall m LEFT JOIN unit u ON u.unitid = m.unitid LEFT JOIN unittype t ON t.unittypeid = u.unittypeid
  WHERE m.clientid = $1 ORDER BY m.instdate DESC $$;

CREATE FUNCTION usp_install_insert(OUT "installID" integer, "addby" integer, "NextSvcDT" timestamp, "InstDT" timestamp,
    "VehicleID" bigint, "UnitID" integer) LANGUAGE sql AS $$
  INSERT INTO install (vehicleid, unitid, instdate, nextsvcdt, addby, modby) VALUES ($4, $5, $3, $2, $1, $1) RETURNING installid $$;

CREATE FUNCTION usp_checkforpreviousinstalls_get("ClientID" bigint) RETURNS TABLE("HasBeenInstalled" boolean) LANGUAGE sql AS $$
  SELECT EXISTS (SELECT 1 FROM install n JOIN vehicle v ON v.vehicleid = n.vehicleid WHERE v.clientid = $1)
      OR EXISTS (SELECT 1 FROM mmuinstall m WHERE m.clientid = $1) $$;

CREATE FUNCTION usp_clientprocessinglogs_get("ClientID" bigint)
RETURNS TABLE("ProcessingLogID" integer, "VehicleID" bigint, "FileName" text, "ManifestItemName" text, "JurisdictionID" integer,
  "ProcessingDate" timestamp, "EventLogID" integer, "ErrorMessage" text, "ProcessingTypeID" integer,
  "ProcessingResultID" integer, "SerialNumber" text) LANGUAGE sql AS $$
  SELECT p.processinglogid, p.vehicleid, p.filename, p.manifestitemname, p.jurisdictionid, p.processingdate, p.eventlogid,
         p.errormessage, p.processingtypeid, p.processingresultid, p.serialnumber
  FROM processinglog p WHERE p.clientid = $1 ORDER BY p.processingdate DESC $$;

CREATE FUNCTION usp_clientquestionresponse_get("QuestionCode" text, "ClientID" bigint)
RETURNS TABLE("QuestionID" integer, "ClientID" bigint, "Response" text, "AddDT" timestamp) LANGUAGE sql AS $$
  SELECT r.questionid, r.clientid, r.response, r.adddt FROM clientquestionresponse r JOIN question q ON q.questionid = r.questionid
  WHERE q.questioncode = $1 AND r.clientid = $2 $$;

CREATE FUNCTION usp_clientquestionresponse_save("ClientID" bigint, "QuestionID" integer, "Response" text, "WebUserID" integer)
RETURNS void LANGUAGE sql AS $$
  INSERT INTO clientquestionresponse (clientid, questionid, response, addby) VALUES ($1, $2, $3, $4)
  ON CONFLICT (clientid, questionid) DO UPDATE SET response = EXCLUDED.response, addby = EXCLUDED.addby, adddt = now() $$;

CREATE FUNCTION usp_questionwithoptionsactive_get("QuestionCode" text, "LanguageID" integer)
RETURNS TABLE("QuestionID" integer, "QuestionCode" text, "QuestionDisplayText" text, "QuestionTypeID" integer,
  "Required" boolean, "LanguageID" integer, "QuestionOptionID" integer, "OptionDisplayText" text, "OptionValue" text,
  "OptionOrder" integer, "OptionIsDefault" boolean) LANGUAGE sql AS $$
  SELECT q.questionid, q.questioncode, t.displaytext, q.questiontypeid, q.required, $2, o.questionoptionid, o.displaytext,
         o.value, o.optionorder, o.isdefault
  FROM question q LEFT JOIN questiontext t ON t.questionid = q.questionid AND t.languageid = $2
  JOIN questionoption o ON o.questionid = q.questionid AND o.languageid = $2
  WHERE q.questioncode = $1 AND q.active ORDER BY o.optionorder $$;

------------------------------------------------------------------------------------------------ client portal
CREATE FUNCTION usp_cp_getuserbyclientid("ClientID" bigint, "JurID" integer)
RETURNS TABLE("UserID" integer, "Email" text, "LocationID" integer, "FirstName" text, "LastName" text, "BrandID" integer,
  "LastLoginDate" timestamp) LANGUAGE sql AS $$
  SELECT u.userid, u.email, u.locationid, u.firstname, u.lastname, u.brandid, u.lastlogindate
  FROM cpuser u WHERE u.clientid = $1 AND u.jurisdictionid = $2 $$;

CREATE FUNCTION usp_cp_getclientsusingsameemail("Email" text, "BrandId" integer)
RETURNS TABLE("ClientID" bigint, "UserID" integer, "Email" text, "JurisdictionID" integer, "LocationID" integer,
  "FirstName" text, "LastName" text, "BrandID" integer) LANGUAGE sql AS $$
  SELECT u.clientid, u.userid, u.email, u.jurisdictionid, u.locationid, u.firstname, u.lastname, u.brandid
  FROM cpuser u WHERE lower(u.email) = lower($1) AND u.brandid = $2 $$;

CREATE FUNCTION usp_hubspot_createuserandnotification("ClientID" bigint, "EmailAddress" text) RETURNS void LANGUAGE sql AS $$
  INSERT INTO hubspotnotification (clientid, emailaddress) VALUES ($1, $2) $$;

-- Brings the portal user of a client in line with the client's record, creating it when missing.
CREATE FUNCTION usp_cp_syncuserfromplus("ClientID" bigint, "JurID" integer) RETURNS void LANGUAGE plpgsql AS $$
BEGIN
  UPDATE cpuser u SET email = c.email, locationid = c.locationid, firstname = c.firstname, lastname = c.lastname, brandid = c.brandid
  FROM client c WHERE c.clientid = "ClientID" AND u.clientid = "ClientID" AND u.jurisdictionid = "JurID";
  IF NOT FOUND THEN
    INSERT INTO cpuser (clientid, jurisdictionid, email, locationid, firstname, lastname, brandid)
    SELECT c.clientid, "JurID", c.email, c.locationid, c.firstname, c.lastname, c.brandid FROM client c WHERE c.clientid = "ClientID";
  END IF;
END $$;

CREATE FUNCTION usp_invitationlog_save("ClientID" bigint, "InvitiationType" text, "WebUserID" integer) RETURNS void LANGUAGE sql AS $$
  INSERT INTO invitationlog (clientid, invitationtype, webuserid) VALUES ($1, $2, $3) $$;

CREATE FUNCTION usp_trustpilotreviews_get("Email" text)
RETURNS TABLE("Email" text, "Stars" integer, "Brand" text, "Product" text, "createdAt" timestamp, "updatedAt" timestamp)
LANGUAGE sql AS $$
  SELECT t.email, t.stars, t.brand, t.product, t.createdat, t.updatedat FROM trustpilotreview t
  WHERE lower(t.email) = lower($1) ORDER BY t.updatedat $$;

------------------------------------------------------------------------------------------------ reference data
CREATE FUNCTION usp_countries_getfromalliance("AllianceDescription" text)
RETURNS TABLE("CountryID" integer, "Description" text, "Code" text, "UsesState" boolean, "AddBy" integer, "AddDT" timestamp,
  "ModBy" integer, "ModDT" timestamp, "RegionID" integer, "GoogleCode" text) LANGUAGE sql AS $$
  SELECT c.countryid, c.description, c.code, c.usesstate, c.addby, c.adddt, c.modby, c.moddt, c.regionid, c.googlecode
  FROM country c JOIN countryalliance a ON a.countryid = c.countryid WHERE a.alliancedescription = $1 ORDER BY c.description $$;

CREATE FUNCTION usp_jurisdiction_getstateslist("JurisdictionID" integer)
RETURNS TABLE("RegionID" integer, "Description" text) LANGUAGE sql AS $$
  SELECT r.regionid, r.description FROM jurisdictionstate j JOIN region r ON r.regionid = j.regionid
  WHERE j.jurisdictionid = $1 ORDER BY r.description $$;

CREATE FUNCTION usp_region_liststate("ShowAll" boolean, "CountryID" integer, "JurisdictionID" integer)
RETURNS TABLE("RegionID" integer, "Description" text) LANGUAGE sql AS $$
  SELECT r.regionid, r.description FROM region r
  WHERE r.regiontypeid = 1 AND r.countryid = $2
    AND ($1 OR EXISTS (SELECT 1 FROM jurisdictionstate j WHERE j.regionid = r.regionid AND j.jurisdictionid = $3))
  ORDER BY r.description $$;

CREATE FUNCTION usp_namesuffixlanguagebylangid_get("LanguageID" integer)
RETURNS TABLE("NameSuffixID" integer, "Description" text) LANGUAGE sql AS $$
  SELECT n.namesuffixid, n.description FROM namesuffix n WHERE n.languageid = $1 ORDER BY n.namesuffixid $$;

-- Menu entries of the application in the language that need no function or one the user is given.
CREATE FUNCTION usp_sitemenu_get("WebUserID" integer, "LanguageID" integer, "GARNORENApplicationID" integer)
RETURNS TABLE("SiteMenuID" integer, "Text" text, "NavigateURL" text, "LinkTarget" text, "OrderNum" integer, "ParentID" integer,
  "FunctionID" integer, "GARNORENApplicationID" integer) LANGUAGE sql AS $$
  SELECT m.sitemenuid, m.text, m.navigateurl, m.linktarget, m.ordernum, m.parentid, m.functionid, m.garnorenapplicationid
  FROM sitemenu m
  WHERE m.languageid = $2 AND (m.garnorenapplicationid IS NULL OR m.garnorenapplicationid = $3)
    AND (m.functionid IS NULL OR EXISTS (SELECT 1 FROM webuserfunction f WHERE f.webuserid = $1 AND f.functionid = m.functionid))
  ORDER BY m.parentid NULLS FIRST, m.ordernum $$;

CREATE FUNCTION usp_feegroup_dlistlocationfgtype("FieldGroupTypeID" integer, "LocationID" integer, "ClientID" bigint, "ClientType" text)
RETURNS TABLE("FeeGroupID" integer, "Description" text) LANGUAGE sql AS $$
  SELECT g.feegroupid, g.description FROM feegroup g
  WHERE g.locationid = $2 AND g.feegrouptypeid = $1 AND g.active AND g.available
     OR g.feegroupid = (SELECT c.feegroupid FROM client c WHERE c.clientid = $3)
  ORDER BY g.description $$;

CREATE FUNCTION usp_feegroup_dlistlocation("LocationID" integer, "ClientID" bigint)
RETURNS TABLE("FeeGroupID" integer, "Description" text) LANGUAGE sql AS $$
  SELECT g.feegroupid, g.description FROM feegroup g
  WHERE g.locationid = $1 AND g.active AND g.available OR g.feegroupid = (SELECT c.feegroupid FROM client c WHERE c.clientid = $2)
  ORDER BY g.description $$;

CREATE FUNCTION usp_unifiedstateoptionsbystate_get("ConvictionStateRegionID" integer, "ClientTypeId" integer)
RETURNS TABLE("UnifiedStateOptionID" integer, "UnifiedUnitOptionSettingID" integer, "Description" text, "IsDefault" boolean)
LANGUAGE sql AS $$
  SELECT o.unifiedstateoptionid, o.unifiedunitoptionsettingid, o.description, o.isdefault
  FROM unifiedstateoption o JOIN jurisdictionstate j ON j.jurisdictionid = o.jurisdictionid
  WHERE j.regionid = $1 AND NOT o.pam AND (coalesce($2, 0) = 0 OR o.clienttypeid IN (0, $2))
  ORDER BY o.isdefault DESC, o.description $$;

CREATE FUNCTION usp_pamunifiedstateoptionsbystate_get("ConvictionStateRegionID" integer)
RETURNS TABLE("UnifiedStateOptionID" integer, "UnifiedUnitOptionSettingID" integer, "Description" text, "IsDefault" boolean)
LANGUAGE sql AS $$
  SELECT o.unifiedstateoptionid, o.unifiedunitoptionsettingid, o.description, o.isdefault
  FROM unifiedstateoption o JOIN jurisdictionstate j ON j.jurisdictionid = o.jurisdictionid
  WHERE j.regionid = $1 AND o.pam ORDER BY o.isdefault DESC, o.description $$;

CREATE FUNCTION usp_unifiedstateoption_save("JurID" integer, "UnifiedUnitOptionSettingID" integer, "UnifiedDefault" boolean,
    "WebUserID" integer) RETURNS void LANGUAGE plpgsql AS $$
BEGIN
  IF "UnifiedDefault" THEN UPDATE unifiedstateoption SET isdefault = false WHERE jurisdictionid = "JurID"; END IF;
  UPDATE unifiedstateoption SET isdefault = "UnifiedDefault"
  WHERE jurisdictionid = "JurID" AND unifiedunitoptionsettingid = "UnifiedUnitOptionSettingID";
  IF NOT FOUND THEN
    INSERT INTO unifiedstateoption (jurisdictionid, unifiedunitoptionsettingid, isdefault, addby)
    VALUES ("JurID", "UnifiedUnitOptionSettingID", "UnifiedDefault", "WebUserID");
  END IF;
END $$;

CREATE FUNCTION usp_dlstatustypelist_get("RegionID" integer, "LanguageID" integer)
RETURNS TABLE("DLStatusTypeID" text, "Description" text) LANGUAGE sql AS $$
  SELECT d.dlstatustypeid::text, d.description FROM dlstatustype d WHERE d.regionid = $1 AND d.languageid = $2
  ORDER BY d.dlstatustypeid $$;

CREATE FUNCTION usp_dlstatustype_required_get("RegionID" integer) RETURNS TABLE("Required" boolean) LANGUAGE sql AS $$
  SELECT r.dlstatusrequired FROM region r WHERE r.regionid = $1 $$;

CREATE FUNCTION usp_paymenttypes_get("JurisdictionID" integer, "WebUserID" integer)
RETURNS TABLE("PaymentTypeID" integer, "Description" text, "LanguageID" integer, "Active" boolean, "AddBy" integer,
  "AddDT" timestamp, "ModBy" integer, "ModDT" timestamp, "FunctionID" integer, "FunctionCode" text, "DisplayOrder" integer)
LANGUAGE sql AS $$
  SELECT p.paymenttypeid, p.description, p.languageid, p.active, p.addby, p.adddt, p.modby, p.moddt, p.functionid,
         p.functioncode, p.displayorder
  FROM paymenttype p
  WHERE p.active AND (p.jurisdictionid IS NULL OR p.jurisdictionid = $1)
    AND (p.functionid IS NULL OR EXISTS (SELECT 1 FROM webuserfunction f WHERE f.webuserid = $2 AND f.functionid = p.functionid))
  ORDER BY p.displayorder, p.paymenttypeid $$;

CREATE FUNCTION usp_convictionleveltypelist_get("ConvState" integer, "ConvCounty" integer, "ConvCourt" integer,
    "LanguageID" integer, "GetAllActive" boolean)
RETURNS TABLE("ConvictionLevelTypeID" integer, "Description" text) LANGUAGE sql AS $$
  SELECT t.convictionleveltypeid, t.description FROM convictionleveltype t
  WHERE t.active AND t.languageid = $4
    AND ($5 OR EXISTS (SELECT 1 FROM convictionlevelregionxref x WHERE x.convictionleveltypeid = t.convictionleveltypeid
                       AND x.regionid IN ($1, $2, $3)))
  ORDER BY t.description $$;

-- The fees of a fee group as shown to a client; an indigent client sees the indigent amount where one is set.
CREATE FUNCTION usp_feesfordisplay_get("LocationID" integer, "FeeGroupID" integer, "Indigent" boolean, "ClientID" bigint)
RETURNS TABLE("FeeDescription" text, "PaymentAmount" numeric, "FeeDisplayID" integer) LANGUAGE sql AS $$
  SELECT f.description, CASE WHEN $3 THEN coalesce(f.indigentamount, f.amount) ELSE f.amount END, f.feeid
  FROM fee f JOIN feegroup g ON g.feegroupid = f.feegroupid
  WHERE f.feegroupid = $2 AND g.locationid = $1 AND f.display ORDER BY f.feeid $$;

CREATE FUNCTION usp_location_getlocalrepository("LocationID" integer)
RETURNS TABLE("LocationID" integer, "Name" text, "TimeZoneAdjust" integer, "TimeZoneAdjustMinutes" integer,
  "DaylightSavingsTime" boolean) LANGUAGE sql AS $$
  SELECT l.locationid, l.name, l.timezoneadjust, l.timezoneadjustminutes, l.daylightsavingstime FROM location l WHERE l.locationid = $1 $$;

CREATE FUNCTION usp_locationdefaultmonitordays_get("LocationID" integer) RETURNS TABLE("DefaultMonitorDays" integer) LANGUAGE sql AS $$
  SELECT l.defaultmonitordays FROM location l WHERE l.locationid = $1 $$;

CREATE FUNCTION usp_locationpamdefaultmonitordays_get("LocationID" integer) RETURNS TABLE("PAMDefaultMonitorDays" integer) LANGUAGE sql AS $$
  SELECT l.pamdefaultmonitordays FROM location l WHERE l.locationid = $1 $$;

CREATE FUNCTION usp_getactivesolutionbylocationid_pcid("LocationID" integer, "PCID" integer)
RETURNS TABLE("SolutionID" integer) LANGUAGE sql AS $$
  SELECT s.solutionid FROM solution s WHERE s.locationid = $1 AND s.pcid = $2 AND s.disposedt IS NULL
    AND s.expirationdate >= now()::date ORDER BY s.opendt DESC $$;

CREATE FUNCTION usp_solutionmanufacturers_get()
RETURNS TABLE("SolutionManufacturerID" integer, "ManufacturerName" text, "DryGas" boolean, "WetBath" boolean, "AddBy" integer,
  "AddDT" timestamp, "ModBy" integer, "ModDT" timestamp, "Active" boolean) LANGUAGE sql AS $$
  SELECT m.solutionmanufacturerid, m.manufacturername, m.drygas, m.wetbath, m.addby, m.adddt, m.modby, m.moddt, m.active
  FROM solutionmanufacturer m ORDER BY m.manufacturername $$;

------------------------------------------------------------------------------------------------ enrolment codes
CREATE FUNCTION usp_enrollmentcodeids_wpartner_getbystateid("StateRegionID" integer)
RETURNS TABLE("EnrollmentCodeID" integer, "PartnerName" text) LANGUAGE sql AS $$
  SELECT e.enrollmentcodeid, p.name FROM enrollmentcode e JOIN partner p ON p.partnerid = e.partnerid
  LEFT JOIN region r ON r.regionid = e.regionid
  WHERE e.active AND (e.regionid = $1 OR r.parentregionid = $1) ORDER BY e.enrollmentcodeid $$;

CREATE FUNCTION usp_enrollmentcodeid_wpartner_get("EnrollmentCodeID" integer)
RETURNS TABLE("EnrollmentCodeID" integer, "PartnerName" text) LANGUAGE sql AS $$
  SELECT e.enrollmentcodeid, p.name FROM enrollmentcode e JOIN partner p ON p.partnerid = e.partnerid WHERE e.enrollmentcodeid = $1 $$;

CREATE FUNCTION usp_enrollmentcodefeegrouptype_get("EnrollmentCodeID" integer)
RETURNS TABLE("FeeGroupTypeID" integer, "Description" text) LANGUAGE sql AS $$
  SELECT g.feegrouptypeid, t.description FROM enrollmentcode e JOIN feegroup g ON g.feegroupid = e.feegroupid
  LEFT JOIN feegrouptype t ON t.feegrouptypeid = g.feegrouptypeid WHERE e.enrollmentcodeid = $1 $$;

CREATE FUNCTION usp_enrollmentcodefeegroup_enrollmentcodeid_get("EnrollmentCodeID" integer)
RETURNS TABLE("FeeGroupID" integer, "Description" text) LANGUAGE sql AS $$
  SELECT g.feegroupid, g.description FROM enrollmentcode e JOIN feegroup g ON g.feegroupid = e.feegroupid WHERE e.enrollmentcodeid = $1 $$;

------------------------------------------------------------------------------------------------ region rules
CREATE FUNCTION usp_regionruledetails_get()
RETURNS TABLE("RegionID" integer, "RegionRuleDetailID" integer, "RegionRuleID" integer, "Value" text, "RegionTypeID" integer,
  "DefaultValue" text) LANGUAGE sql AS $$
  SELECT d.regionid, d.regionruledetailid, d.regionruleid, d.value, r.regiontypeid, rr.defaultvalue
  FROM regionruledetail d JOIN regionrule rr ON rr.regionruleid = d.regionruleid LEFT JOIN region r ON r.regionid = d.regionid
  ORDER BY d.regionid, d.regionruleid $$;

CREATE FUNCTION usp_regionruledetails_getbyregionidruleid("RegionID" integer, "RegionRuleID" integer)
RETURNS TABLE("RegionID" integer, "RegionRuleDetailID" integer, "RegionRuleID" integer, "Value" text, "RegionTypeID" integer,
  "DefaultValue" text) LANGUAGE sql AS $$
  SELECT d.regionid, d.regionruledetailid, d.regionruleid, d.value, r.regiontypeid, rr.defaultvalue
  FROM regionruledetail d JOIN regionrule rr ON rr.regionruleid = d.regionruleid LEFT JOIN region r ON r.regionid = d.regionid
  WHERE d.regionid = $1 AND d.regionruleid = $2 $$;

CREATE FUNCTION usp_regionruledetails_getbylocationidruleid("LocationID" integer, "RegionRuleID" integer)
RETURNS TABLE("RegionID" integer, "RegionRuleDetailID" integer, "RegionRuleID" integer, "Value" text, "RegionTypeID" integer,
  "DefaultValue" text) LANGUAGE sql AS $$
  SELECT d.regionid, d.regionruledetailid, d.regionruleid, d.value, r.regiontypeid, rr.defaultvalue
  FROM location l JOIN regionruledetail d ON d.regionid = l.regionid JOIN regionrule rr ON rr.regionruleid = d.regionruleid
  LEFT JOIN region r ON r.regionid = d.regionid
  WHERE l.locationid = $1 AND d.regionruleid = $2 $$;

CREATE FUNCTION usp_regionruledetails_getbyjurisdictionidruleid("JurisdictionID" integer, "RegionRuleID" integer)
RETURNS TABLE("RegionID" integer, "RegionRuleDetailID" integer, "RegionRuleID" integer, "Value" text, "RegionTypeID" integer,
  "DefaultValue" text) LANGUAGE sql AS $$
  SELECT d.regionid, d.regionruledetailid, d.regionruleid, d.value, r.regiontypeid, rr.defaultvalue
  FROM jurisdictionstate j JOIN regionruledetail d ON d.regionid = j.regionid JOIN regionrule rr ON rr.regionruleid = d.regionruleid
  LEFT JOIN region r ON r.regionid = d.regionid
  WHERE j.jurisdictionid = $1 AND d.regionruleid = $2 $$;

CREATE FUNCTION usp_regionrule_getdefaultvalue("RegionRuleID" integer) RETURNS TABLE("DefaultValue" text) LANGUAGE sql AS $$
  SELECT r.defaultvalue FROM regionrule r WHERE r.regionruleid = $1 $$;

-- Bypass codes: the rule of the client's conviction state allows NumAllowed codes per IntervalDays.
CREATE FUNCTION usp_bypasscodeeligibility_get("ClientID" bigint, "SerialNum" text)
RETURNS TABLE("IsAllowed" boolean, "Interval" integer, "IntervalText" text, "NumAllowed" integer, "NumUsed" integer,
  "ConvictionState" text) LANGUAGE sql AS $$
  SELECT u.used < b.numallowed, b.intervaldays, b.intervaltext, b.numallowed, u.used, r.description
  FROM client c JOIN region r ON r.regionid = c.convictionstateid JOIN bypassrule b ON b.regionid = r.regionid
  CROSS JOIN LATERAL (SELECT count(*)::integer AS used FROM bypasscode x
                      WHERE x.clientid = c.clientid AND x.adddt >= now() - b.intervaldays * interval '1 day') u
  WHERE c.clientid = $1 $$;

------------------------------------------------------------------------------------------------ reports and documents
CREATE FUNCTION usp_report_getforemailreporttype("EmailReportTypeID" integer)
RETURNS TABLE("ReportID" integer, "RptName" text) LANGUAGE sql AS $$
  SELECT r.reportid, r.rptname FROM emailreporttypereport x JOIN report r ON r.reportid = x.reportid
  WHERE x.emailreporttypeid = $1 ORDER BY r.rptname $$;

-- The reports of the appointment's service at its location, with the client's completion of each.
CREATE FUNCTION usp_report_getlistbyappt("LanguageID" integer, "AppointmentID" integer)
RETURNS TABLE("ReportID" integer, "RptName" text, "Copies" smallint, "ForcePrint" boolean, "ClientSignature" boolean,
  "ClientCompleted" boolean, "ClientCompletedDate" timestamp, "TechSignature" boolean, "TechCompleted" boolean,
  "TechCompletedDate" timestamp) LANGUAGE sql AS $$
  SELECT r.reportid, r.rptname, x.copies, r.forceprint, r.clientsignature, coalesce(c.completed, false), c.completeddate,
         r.techsignature, coalesce(c.techcompleted, false), c.techcompleteddate
  FROM appointment a JOIN bay b ON b.bayid = a.bayid JOIN reportxref x ON x.locationid = b.locationid AND (x.serviceid IS NULL OR x.serviceid = a.serviceid)
  JOIN report r ON r.reportid = x.reportid
  LEFT JOIN clientreport c ON c.reportid = r.reportid AND c.appointmentid = a.appointmentid
  WHERE a.appointmentid = $2 AND r.languageid = $1 ORDER BY r.rptname $$;

CREATE FUNCTION usp_report_getlistbyservice("ServiceID" integer, "RegionID" integer, "LocationID" integer, "LanguageID" integer)
RETURNS TABLE("ReportID" integer, "RptName" text, "Copies" smallint) LANGUAGE sql AS $$
  SELECT r.reportid, r.rptname, x.copies FROM reportxref x JOIN report r ON r.reportid = x.reportid
  WHERE (x.serviceid IS NULL OR x.serviceid = $1) AND ($3 = -1 OR x.locationid = $3) AND r.languageid = $4
    AND ($2 = -1 OR EXISTS (SELECT 1 FROM reportregionxref g WHERE g.reportid = r.reportid AND g.regionid = $2))
  ORDER BY r.rptname $$;

CREATE FUNCTION usp_document_getlist_byservicelocation("ServiceID" integer, "LocationID" integer, "LanguageID" integer)
RETURNS TABLE("ReportID" integer, "RptName" text, "ClientSignature" boolean, "TechSignature" boolean) LANGUAGE sql AS $$
  SELECT r.reportid, r.rptname, r.clientsignature, r.techsignature FROM reportxref x JOIN report r ON r.reportid = x.reportid
  WHERE x.locationid = $2 AND ($1 = -1 OR x.serviceid IS NULL OR x.serviceid = $1) AND r.languageid = $3 ORDER BY r.rptname $$;

-- The reports of a location; those marked for managers only need the user's manager function (1).
CREATE FUNCTION usp_report_list("WebUserId" integer, "LocationID" integer, "LanguageID" integer)
RETURNS TABLE("ReportID" integer, "RptName" text, "RptFile" text, "FileType" text) LANGUAGE sql AS $$
  SELECT DISTINCT r.reportid, r.rptname, r.rptfile, r.filetype FROM reportxref x JOIN report r ON r.reportid = x.reportid
  WHERE x.locationid = $2 AND r.languageid = $3
    AND (NOT x.mgronly OR EXISTS (SELECT 1 FROM webuserfunction f WHERE f.webuserid = $1 AND f.functionid = 1))
  ORDER BY r.rptname $$;

CREATE FUNCTION usp_reportsbyregionservice_get("ConvStateRegionID" integer, "ConvCountyRegionID" integer,
    "ConvCourtRegionID" integer, "DLStateRegionID" integer, "ServiceID" integer, "LanguageID" integer, "LocationID" integer,
    "AppointmentID" integer, "ClientID" bigint, "VehicleID" bigint)
RETURNS TABLE("ReportID" integer, "RptName" text, "RptFile" text, "FileType" text, "ClientSignature" boolean,
  "TechSignature" boolean) LANGUAGE sql AS $$
  SELECT DISTINCT r.reportid, r.rptname, r.rptfile, r.filetype, r.clientsignature, r.techsignature
  FROM reportregionxref g JOIN report r ON r.reportid = g.reportid
  WHERE g.regionid IN ($1, $2, $3, $4) AND ($5 = -1 OR g.serviceid IS NULL OR g.serviceid = $5) AND r.languageid = $6
  ORDER BY r.rptname $$;

CREATE FUNCTION usp_completablereport_get("ClientID" bigint, "ReportID" integer, "LocationID" integer, "RegionID" integer,
    "ServiceID" integer, "AppointmentID" integer, "VehicleID" bigint)
RETURNS TABLE("ClientSignature" boolean, "ClientCompleted" boolean, "ClientCompletedDate" timestamp, "TechSignature" boolean,
  "TechCompleted" boolean, "TechCompletedDate" timestamp, "TechID" integer, "FilePath" text) LANGUAGE sql AS $$
  SELECT r.clientsignature, coalesce(c.completed, false), c.completeddate, r.techsignature, coalesce(c.techcompleted, false),
         c.techcompleteddate, c.techid, c.filepath
  FROM report r LEFT JOIN LATERAL (SELECT * FROM clientreport k WHERE k.clientid = $1 AND k.reportid = r.reportid
                                   AND ($6 = 0 OR k.appointmentid = $6) ORDER BY k.clientreportid DESC LIMIT 1) c ON true
  WHERE r.reportid = $2 AND (r.clientsignature OR r.techsignature) $$;

CREATE FUNCTION usp_clientcompletedreport_get("ClientID" bigint, "ReportID" integer)
RETURNS TABLE("Signature" boolean, "ClientID" bigint, "ReportID" integer, "Completed" boolean, "CompletedDate" timestamp,
  "FilePath" text) LANGUAGE sql AS $$
  SELECT c.signature, c.clientid, c.reportid, c.completed, c.completeddate, c.filepath FROM clientreport c
  WHERE c.clientid = $1 AND c.reportid = $2 AND c.completed ORDER BY c.completeddate DESC LIMIT 1 $$;

------------------------------------------------------------------------------------------------ email reports and monitors
CREATE FUNCTION usp_emailreportprogramxref_savelist("EmailReportID" integer, "ProgramTypeIDs" integer[]) RETURNS void LANGUAGE sql AS $$
  DELETE FROM emailreportprogramxref WHERE emailreportid = $1;
  INSERT INTO emailreportprogramxref (emailreportid, programtypeid) SELECT DISTINCT $1, n FROM unnest($2) n $$;

CREATE FUNCTION usp_emailreportconvictionlevelxref_savelist("EmailReportID" integer, "ConvictionLevelIDs" integer[])
RETURNS void LANGUAGE sql AS $$
  DELETE FROM emailreportconvictionlevelxref WHERE emailreportid = $1;
  INSERT INTO emailreportconvictionlevelxref (emailreportid, convictionleveltypeid) SELECT DISTINCT $1, n FROM unnest($2) n $$;

CREATE FUNCTION usp_emailreportprogramxrefs_get("EmailReportID" integer)
RETURNS TABLE("ProgramTypeID" integer, "Description" text, "EmailReportID" integer) LANGUAGE sql AS $$
  SELECT x.programtypeid, coalesce(p.description, ''), x.emailreportid FROM emailreportprogramxref x
  LEFT JOIN programtype p ON p.programtypeid = x.programtypeid WHERE x.emailreportid = $1 ORDER BY x.programtypeid $$;

CREATE FUNCTION usp_emailreportconvictionlevelxrefs_get("EmailReportID" integer)
RETURNS TABLE("ConvictionLevelTypeID" integer, "Description" text, "EmailReportID" integer) LANGUAGE sql AS $$
  SELECT x.convictionleveltypeid, coalesce(t.description, ''), x.emailreportid FROM emailreportconvictionlevelxref x
  LEFT JOIN convictionleveltype t ON t.convictionleveltypeid = x.convictionleveltypeid WHERE x.emailreportid = $1
  ORDER BY x.convictionleveltypeid $$;

CREATE FUNCTION usp_emailreportstatexrefs_get("EmailReportID" integer)
RETURNS TABLE("ConvictionStateID" integer, "DLState" text, "EmailReportID" integer, "DLStateRequired" boolean,
  "ReportingAgencyID" integer) LANGUAGE sql AS $$
  SELECT x.convictionstateid, r.shortname, x.emailreportid, x.dlstaterequired, x.reportingagencyid FROM emailreportstatexref x
  LEFT JOIN region r ON r.regionid = x.convictionstateid WHERE x.emailreportid = $1 $$;

CREATE FUNCTION usp_emailreportstatexref_save("EmailReportID" integer, "ConvictionStateID" integer, "DLStateRequired" boolean)
RETURNS void LANGUAGE sql AS $$
  INSERT INTO emailreportstatexref (emailreportid, convictionstateid, dlstaterequired) VALUES ($1, $2, $3)
  ON CONFLICT (emailreportid) DO UPDATE SET convictionstateid = EXCLUDED.convictionstateid, dlstaterequired = EXCLUDED.dlstaterequired $$;

CREATE FUNCTION usp_generalemailrecipient_getbygroupcode("GroupCode" text)
RETURNS TABLE("GeneralEmailRecipientID" integer, "GroupCode" text, "Email" text, "Active" boolean, "AddBy" integer,
  "AddDT" timestamp, "ModBy" integer, "ModDT" timestamp) LANGUAGE sql AS $$
  SELECT g.generalemailrecipientid, g.groupcode, g.email, g.active, g.addby, g.adddt, g.modby, g.moddt
  FROM generalemailrecipient g WHERE g.groupcode = $1 ORDER BY g.email $$;

CREATE FUNCTION usp_monitordetail_insert("WebUserID" integer, "MonitorTypeID" integer, "EntityName" text, "AddBy" integer,
    "RealTimeEmail" boolean, "RealTimeText" boolean) RETURNS void LANGUAGE sql AS $$
  INSERT INTO monitordetail (webuserid, monitortypeid, entityname, addby, realtimeemail, realtimetext) VALUES ($1, $2, $3, $4, $5, $6) $$;

CREATE FUNCTION usp_monitorprogramfilterxref_deleteforuser("WebUserID" integer) RETURNS void LANGUAGE sql AS $$
  DELETE FROM monitorprogramfilterxref WHERE webuserid = $1 $$;

CREATE FUNCTION usp_monitorprogramfilterxref_insert("ReportProgramFilterID" integer, "WebUserID" integer) RETURNS void LANGUAGE sql AS $$
  INSERT INTO monitorprogramfilterxref (reportprogramfilterid, webuserid) VALUES ($1, $2) $$;

CREATE FUNCTION usp_monitorxref_insert("WebUserID" integer, "ClientID" bigint, "RegionID" integer) RETURNS void LANGUAGE sql AS $$
  INSERT INTO monitorxref (webuserid, clientid, regionid) VALUES ($1, $2, $3) $$;

CREATE FUNCTION usp_monitorxref_delete("MonitorXREFID" integer) RETURNS void LANGUAGE sql AS $$
  DELETE FROM monitorxref WHERE monitorxrefid = $1 $$;

-- Monitors (web users with a monitor detail) of the region's clients, of the brand and jurisdiction.
CREATE FUNCTION usp_monitor_list_byregionbrand("RegionID" integer, "BrandID" integer, "JurisdictionID" integer)
RETURNS TABLE("WebUserID" integer, "UserName" text, "FirstName" text, "LastName" text, "Address1" text, "Address2" text,
  "City" text, "State" text, "EmailAddress" text, "Phone" text, "Fax" text, "MonitoryTypeDescription" text, "EntityName" text)
LANGUAGE sql AS $$
  SELECT DISTINCT w.webuserid, w.username, w.firstname, w.lastname, w.address1, w.address2, w.city, w.state, w.emailaddress,
         w.phone, w.fax, t.description, d.entityname
  FROM monitordetail d JOIN webuser w ON w.webuserid = d.webuserid LEFT JOIN monitortype t ON t.monitortypeid = d.monitortypeid
  WHERE (w.brandid IS NULL OR w.brandid = $2)
    AND EXISTS (SELECT 1 FROM monitorxref x WHERE x.webuserid = w.webuserid AND x.regionid = $1)
  ORDER BY w.lastname, w.firstname $$;

------------------------------------------------------------------------------------------------ inventory, files, payments
CREATE FUNCTION usp_inventoryrequest_create("LocationID" integer, "InvRequestStatus" integer, "SpecialInstruction" text,
    "WebUserID" integer, "IsPurchase" integer, "ClientID" bigint DEFAULT NULL) RETURNS integer LANGUAGE sql AS $$
  INSERT INTO inventoryrequest (locationid, invrequeststatusid, specialinstruction, ispurchase, clientid, addby)
  VALUES ($1, $2, $3, $5 <> 0, $6, $4) RETURNING inventoryrequestid $$;

-- Cancels the client's open requests (status 1, requested) of the jurisdiction's locations; status 5 is cancelled.
CREATE FUNCTION usp_inventoryrequest_cancel_byclientid("ClientID" bigint, "JurID" integer, "VehicleID" bigint) RETURNS void LANGUAGE sql AS $$
  UPDATE inventoryrequest r SET invrequeststatusid = 5, moddt = now()
  WHERE r.clientid = $1 AND r.invrequeststatusid = 1 AND ($3 = 0 OR r.vehicleid IS NULL OR r.vehicleid = $3)
    AND EXISTS (SELECT 1 FROM location l WHERE l.locationid = r.locationid AND (l.jurisdictionid IS NULL OR l.jurisdictionid = $2)) $$;

-- The unit types the service installs of which the location holds no unit in stock (unit status 1).
CREATE FUNCTION usp_inventoryrequest_getunittypesforinstall("AptDate" timestamp, "ClientID" bigint, "LocationID" integer,
    "ServiceID" integer) RETURNS TABLE("UnitTypeID" integer) LANGUAGE sql AS $$
  SELECT s.unittypeid FROM serviceunittype s
  WHERE s.serviceid = $4
    AND NOT EXISTS (SELECT 1 FROM unit u WHERE u.locationid = $3 AND u.unittypeid = s.unittypeid AND u.unitstatusid = 1)
  ORDER BY s.unittypeid $$;

CREATE FUNCTION usp_reuploadlist_get() RETURNS TABLE("ReuploadQueueID" integer, "FileArea" integer, "FileName" text) LANGUAGE sql AS $$
  SELECT q.reuploadqueueid, q.filearea, q.filename FROM reuploadqueue q WHERE NOT q.reuploaded ORDER BY q.reuploadqueueid $$;

CREATE FUNCTION usp_reuploadlist_update_reuploaded("ReuploadQueueID" integer, "TerminalID" integer, "ReuploadDate" timestamptz)
RETURNS void LANGUAGE sql AS $$
  UPDATE reuploadqueue SET reuploaded = true, terminalid = $2, reuploaddate = $3 WHERE reuploadqueueid = $1 $$;

CREATE FUNCTION usp_recurringpaymentcard_insert("ClientID" bigint, "LocationID" integer, "GateID" text, "CardType" text,
    "CCLastFour" text, "SwipeTime" timestamp, "GARNORENApplicationID" integer, "BillingDays" integer,
    "BillingBufferDays" integer, "AddBy" integer, "LastChargedDate" timestamp, "CreditCardStatusId" integer)
RETURNS integer LANGUAGE sql AS $$
  INSERT INTO recurringpaymentcard (clientid, locationid, gateid, cardtype, cclastfour, swipetime, garnorenapplicationid,
    billingdays, billingbufferdays, addby, lastchargeddate, creditcardstatusid)
  VALUES ($1, $2, $3, $4, $5, $6, $7, $8, $9, $10, $11, $12) RETURNING recurringpaymentcardid $$;

CREATE FUNCTION usp_recurringpaymentcard_update("RecurringPaymentCardID" integer, "ClientID" bigint, "LocationID" integer,
    "GateID" text, "CardType" text, "CCLastFour" text, "SwipeTime" timestamp, "GARNORENApplicationID" integer,
    "BillingDays" integer, "BillingBufferDays" integer, "ModBy" integer, "LastChargedDate" timestamp,
    "CreditCardStatusId" integer) RETURNS void LANGUAGE sql AS $$
  UPDATE recurringpaymentcard SET clientid = $2, locationid = $3, gateid = $4, cardtype = $5, cclastfour = $6, swipetime = $7,
    garnorenapplicationid = $8, billingdays = $9, billingbufferdays = $10, modby = $11, moddt = now(), lastchargeddate = $12,
    creditcardstatusid = $13
  WHERE recurringpaymentcardid = $1 $$;

CREATE FUNCTION usp_recurringpaymentcard_getbyclientid("ClientID" bigint) RETURNS SETOF recurringpaymentcard LANGUAGE sql AS $$
  SELECT * FROM recurringpaymentcard WHERE clientid = $1 ORDER BY recurringpaymentcardid $$;

CREATE FUNCTION usp_recurringpaymentcard_get("RecurringPaymentCardID" integer) RETURNS SETOF recurringpaymentcard LANGUAGE sql AS $$
  SELECT * FROM recurringpaymentcard WHERE recurringpaymentcardid = $1 $$;

CREATE FUNCTION usp_taldetosession_insert("SessionID" text, "TransType" text, "Amount" numeric, "JurisdictionID" integer,
    "LocationID" integer, "ClientID" bigint, "InvoiceID" integer, "WebsiteRedirect" text, "CallingPage" text, "NextPage" text,
    "AddBy" integer, "RecPayCard" boolean, "CardOnFile" boolean) RETURNS void LANGUAGE sql AS $$
  INSERT INTO taldetosession (sessionid, transtype, amount, jurisdictionid, locationid, clientid, invoiceid, websiteredirect,
    callingpage, nextpage, addby, recpaycard, cardonfile)
  VALUES ($1, $2, $3, $4, $5, $6, $7, $8, $9, $10, $11, $12, $13) $$;

CREATE FUNCTION usp_taldetochecksession_insert("sessionid" text, "approved" text, "transtype" text, "gateid" text,
    "authcode" text, "avsreply" text, "cvv2reply" text, "approvedamt" numeric, "invoiceno" text, "bal" numeric, "first6" text,
    "last4" text, "cardtype" text, "cardname" text, "expmonth" text, "expyear" text, "description" text, "declinecount" integer,
    "completed" boolean, "JurisdictionID" integer, "LocationID" integer, "ClientID" bigint, "InvoiceID" integer,
    "WebsiteRedirect" text, "CallingPage" text, "NextPage" text) RETURNS integer LANGUAGE sql AS $$
  INSERT INTO taldetochecksession (sessionid, approved, transtype, gateid, authcode, avsreply, cvv2reply, approvedamt, invoiceno,
    bal, first6, last4, cardtype, cardname, expmonth, expyear, description, declinecount, completed, jurisdictionid,
    locationid, clientid, invoiceid, websiteredirect, callingpage, nextpage)
  VALUES ($1, $2, $3, $4, $5, $6, $7, $8, $9, $10, $11, $12, $13, $14, $15, $16, $17, $18, $19, $20, $21, $22, $23, $24, $25, $26)
  RETURNING taldetochecksessionid $$;

CREATE FUNCTION usp_transferrequest_save(INOUT "TransferRequestID" integer, "ClientID" bigint, "LocationIDFrom" integer,
    "LocationIDTo" integer, "Closed" boolean, "ClosedDt" timestamp, "AuditID" integer) LANGUAGE plpgsql AS $$
BEGIN
  IF coalesce("TransferRequestID", 0) > 0 THEN
    UPDATE transferrequest SET clientid = "ClientID", locationidfrom = "LocationIDFrom", locationidto = "LocationIDTo",
      closed = coalesce("Closed", false), closeddt = "ClosedDt", modby = "AuditID", moddt = now()
    WHERE transferrequestid = "TransferRequestID";
  ELSE
    INSERT INTO transferrequest (clientid, locationidfrom, locationidto, closed, closeddt, addby, modby)
    VALUES ("ClientID", "LocationIDFrom", "LocationIDTo", coalesce("Closed", false), "ClosedDt", "AuditID", "AuditID")
    RETURNING transferrequestid INTO "TransferRequestID";
  END IF;
END $$;

CREATE FUNCTION usp_mmuwirelessevent_save("ClientID" bigint, "SerialNumber" text, "EventDT" timestamp, "EventDescription" text,
    "EventValue" text, "PhotoFileName" text, "GPSLatitude" numeric, "GPSLongitude" numeric, "SignalStrength" integer,
    "UnitState" integer, "StatusUpdate" boolean, "SatellitesInView" integer, "EstimatedLocation" text, "AddDT" timestamp,
    "EventLogCodeID" integer, "IDMatchScore" integer, "PositiveIDMatch" boolean) RETURNS void LANGUAGE sql AS $$
  INSERT INTO mmuwirelessevent (clientid, serialnumber, eventdt, eventdescription, eventvalue, photofilename, gpslatitude,
    gpslongitude, signalstrength, unitstate, statusupdate, satellitesinview, estimatedlocation, adddt, eventlogcodeid,
    idmatchscore, positiveidmatch)
  VALUES ($1, $2, $3, $4, $5, $6, $7, $8, $9, $10, $11, $12, $13, coalesce($14, now()), $15, $16, $17) $$;

CREATE FUNCTION usp_get_graceperiod_byunitoptionsettingid("unitoptionsettingid" integer) RETURNS integer LANGUAGE sql AS $$
  SELECT coalesce((SELECT s.graceperiod FROM unified.unitoptionsetting s WHERE s.unitoptionsettingid = $1), 0) $$;

------------------------------------------------------------------------------------------------ security
-- A new, open reset request of the web user; its link id is what the reset page is given. The brand comes as
-- "BrandId" (the data managers) or "CompanyID" (the unified web user service).
CREATE FUNCTION usp_resetpassword_createlink("WebUserId" integer, "RequestIP" text, "RequestApp" text,
    "BrandId" integer DEFAULT NULL, "CompanyID" integer DEFAULT NULL)
RETURNS TABLE("LinkId" uuid, "WebUserId" integer) LANGUAGE sql AS $$
  INSERT INTO passwordresetrequest (webuserid, requestdate, linkid, closed, requestip, requestapplication)
  SELECT w.webuserid, now(), gen_random_uuid(), false, $2, $3 FROM webuser w
  WHERE w.webuserid = $1 AND w.active AND (coalesce($4, $5, 0) = 0 OR w.brandid IS NULL OR w.brandid = coalesce($4, $5))
  RETURNING linkid, webuserid $$;

CREATE FUNCTION usp_unittype_getbyunittypeid("UnitTypeID" integer)
RETURNS TABLE("UnitTypeID" integer, "Description" text) LANGUAGE sql AS $$
  SELECT t.unittypeid, t.description FROM unittype t WHERE t.unittypeid = $1 $$;

CREATE FUNCTION usp_taldetochecksession_update("TaldeToCheckSessionID" integer, "sessionid" text, "approved" text,
    "transtype" text, "gateid" text, "authcode" text, "avsreply" text, "cvv2reply" text, "approvedamt" numeric,
    "invoiceno" text, "bal" numeric, "first6" text, "last4" text, "cardtype" text, "cardname" text, "expmonth" text,
    "expyear" text, "description" text, "declinecount" integer, "completed" boolean, "JurisdictionID" integer,
    "LocationID" integer, "ClientID" bigint, "InvoiceID" integer, "WebsiteRedirect" text, "CallingPage" text,
    "NextPage" text) RETURNS integer LANGUAGE sql AS $$
  UPDATE taldetochecksession SET sessionid = $2, approved = $3, transtype = $4, gateid = $5, authcode = $6, avsreply = $7,
    cvv2reply = $8, approvedamt = $9, invoiceno = $10, bal = $11, first6 = $12, last4 = $13, cardtype = $14, cardname = $15,
    expmonth = $16, expyear = $17, description = $18, declinecount = $19, completed = $20, jurisdictionid = $21,
    locationid = $22, clientid = $23, invoiceid = $24, websiteredirect = $25, callingpage = $26, nextpage = $27
  WHERE taldetochecksessionid = $1 RETURNING taldetochecksessionid $$;

------------------------------------------------------------------------------------------------ jurisdiction reports
-- A tamper found in an event log detail becomes a task-run detail (the report queued for the jurisdiction) and a
-- photo tamper log entry pointing at it; the task-run detail's id is returned.
CREATE FUNCTION tamper_report("JurisdictionID" integer, "ClientID" bigint, "EventLogDetailID" integer,
    "EventLogRealTimeID" integer, "WebUserID" integer, "EntityType" text, "ReportText" text) RETURNS integer LANGUAGE plpgsql AS $$
DECLARE t integer;
BEGIN
  INSERT INTO taskrundetail (taskrundetailstatusid, detaildate, jurisdictionid, clientid, entitytype, entitytypeid, reporttext, moddate, moduserid)
  VALUES (1, now(), "JurisdictionID", "ClientID", "EntityType", coalesce("EventLogDetailID", "EventLogRealTimeID")::text,
          "ReportText", now(), "WebUserID")
  RETURNING taskrundetailid INTO t;
  INSERT INTO phototamperlog (clientid, jurisdictionid, regionid, eventlogdetailid, eventlogrealtimeid, taskrundetailid, addby, adddate)
  VALUES (coalesce("ClientID", 0), coalesce("JurisdictionID", 0),
          coalesce((SELECT c.convictionstateid FROM client c WHERE c.clientid = "ClientID"), 0),
          "EventLogDetailID", "EventLogRealTimeID", t, coalesce("WebUserID", 0), now());
  RETURN t;
END $$;

CREATE FUNCTION detail_client("EventLogDetailID" bigint) RETURNS bigint LANGUAGE sql STABLE AS $$
  SELECT coalesce(e.clientid, v.clientid) FROM eventlogdetail d JOIN eventlog e ON e.eventlogid = d.eventlogid
  LEFT JOIN vehicle v ON v.vehicleid = e.vehicleid WHERE d.eventlogdetailid = $1 $$;

CREATE FUNCTION usp_azreporttamper("JurisdictionID" bigint, "EventLogDetailID" bigint, INOUT "TaskRunDetailID" integer,
    "WebUserID" integer DEFAULT NULL) LANGUAGE plpgsql AS $$
BEGIN
  INSERT INTO azreport (clientid, eventlogid, eventlogdetailid, addby)
  SELECT detail_client("EventLogDetailID"), d.eventlogid, d.eventlogdetailid, "WebUserID" FROM eventlogdetail d
  WHERE d.eventlogdetailid = "EventLogDetailID";
  IF FOUND THEN
    "TaskRunDetailID" := tamper_report("JurisdictionID"::integer, detail_client("EventLogDetailID"), "EventLogDetailID"::integer,
                                      NULL, "WebUserID", 'AZReport', 'Tamper');
  END IF;
END $$;

CREATE FUNCTION usp_azreporttamper_realtime("JurisdictionID" bigint, "EventLogRealTimeID" bigint, "WebUserID" integer,
    INOUT "TaskRunDetailID" integer, "EventJurID" integer) LANGUAGE plpgsql AS $$
DECLARE c bigint;
BEGIN
  SELECT coalesce(r.clientid, v.clientid) INTO c FROM eventlogrealtime r LEFT JOIN vehicle v ON v.vehicleid = r.vehicleid
  WHERE r.eventlogrealtimeid = "EventLogRealTimeID";
  IF FOUND THEN
    INSERT INTO azreport (clientid, eventlogrealtimeid, addby) VALUES (c, "EventLogRealTimeID", "WebUserID");
    "TaskRunDetailID" := tamper_report(coalesce(nullif("EventJurID", -1), "JurisdictionID"::integer), c, NULL,
                                      "EventLogRealTimeID"::integer, "WebUserID", 'AZReport', 'Tamper');
  END IF;
END $$;

CREATE FUNCTION usp_dcreporttamper("JurisdictionID" bigint, "EventLogDetailID" bigint, "WebUserID" integer,
    "DCViolationDescription" text, INOUT "TaskRunDetailID" integer) LANGUAGE plpgsql AS $$
BEGIN
  IF EXISTS (SELECT 1 FROM eventlogdetail d WHERE d.eventlogdetailid = "EventLogDetailID") THEN
    "TaskRunDetailID" := tamper_report("JurisdictionID"::integer, detail_client("EventLogDetailID"), "EventLogDetailID"::integer,
                                      NULL, "WebUserID", 'DCReport', "DCViolationDescription");
  END IF;
END $$;

CREATE FUNCTION usp_mireporttamper("EventLogID" bigint, "EventLogDetailID" bigint, "WebUserID" integer,
    INOUT "PhotoTamperLogID" integer) LANGUAGE plpgsql AS $$
DECLARE t integer;
BEGIN
  IF EXISTS (SELECT 1 FROM eventlogdetail d WHERE d.eventlogdetailid = "EventLogDetailID" AND d.eventlogid = "EventLogID") THEN
    t := tamper_report(NULL, detail_client("EventLogDetailID"), "EventLogDetailID"::integer, NULL, "WebUserID", 'MIReport', 'Tamper');
    SELECT p.phototamperlogid INTO "PhotoTamperLogID" FROM phototamperlog p WHERE p.taskrundetailid = t;
  END IF;
END $$;

CREATE FUNCTION usp_mnreporttamper("EventLogID" bigint, "EventLogDetailID" bigint, "WebUserID" integer,
    INOUT "PhotoTamperLogID" integer) LANGUAGE plpgsql AS $$
DECLARE t integer; c bigint := detail_client("EventLogDetailID");
BEGIN
  IF EXISTS (SELECT 1 FROM eventlogdetail d WHERE d.eventlogdetailid = "EventLogDetailID" AND d.eventlogid = "EventLogID") THEN
    INSERT INTO mnreport (mnreporttypeid, eventlogid, clientid, firstname, midname, lastname, dob, dlnum, eventdt, message, eventlogdetailid1)
    SELECT 1, "EventLogID", c.clientid, c.firstname, c.midname, c.lastname, c.dob, c.dlnum, d.eventdt, 'Tamper', d.eventlogdetailid
    FROM eventlogdetail d LEFT JOIN client c ON c.clientid = detail_client(d.eventlogdetailid)
    WHERE d.eventlogdetailid = "EventLogDetailID";
    t := tamper_report(NULL, c, "EventLogDetailID"::integer, NULL, "WebUserID", 'MNReport', 'Tamper');
    SELECT p.phototamperlogid INTO "PhotoTamperLogID" FROM phototamperlog p WHERE p.taskrundetailid = t;
  END IF;
END $$;

CREATE FUNCTION usp_mnreporttamper_realtime("VehicleID" bigint, "EventLogRealTimeID" bigint, "WebUserID" integer,
    INOUT "PhotoTamperLogID" integer, "EventJurID" integer) LANGUAGE plpgsql AS $$
DECLARE t integer; c bigint;
BEGIN
  SELECT v.clientid INTO c FROM eventlogrealtime r JOIN vehicle v ON v.vehicleid = r.vehicleid
  WHERE r.eventlogrealtimeid = "EventLogRealTimeID" AND r.vehicleid = "VehicleID";
  IF FOUND THEN
    t := tamper_report(nullif("EventJurID", 0), c, NULL, "EventLogRealTimeID"::integer, "WebUserID", 'MNReport', 'Tamper');
    SELECT p.phototamperlogid INTO "PhotoTamperLogID" FROM phototamperlog p WHERE p.taskrundetailid = t;
  END IF;
END $$;

-- A lockout report for the vehicle's client and installed unit.
CREATE FUNCTION usp_moreport_lockout("VehicleID" bigint) RETURNS void LANGUAGE sql AS $$
  INSERT INTO moreport (clientid, dlnum, ssn, lastname, firstname, midname, homeaddr1, homeaddr2, city, state, zip, dob,
    serial, installdate, monitorstatus, servicedate, approved, adddt, hide)
  SELECT c.clientid, c.dlnum, c.ssn, c.lastname, c.firstname, c.midname, c.homeaddr1, c.homeaddr2, c.city, c.state, c.zip,
         c.dob, u.serial, n.instdate, 'Lockout', now(), false, now(), false
  FROM vehicle v JOIN client c ON c.clientid = v.clientid
  LEFT JOIN install n ON n.vehicleid = v.vehicleid AND n.remdate IS NULL LEFT JOIN unit u ON u.unitid = n.unitid
  WHERE v.vehicleid = $1 $$;

DROP TYPE IF EXISTS azreport_row CASCADE;
CREATE TYPE azreport_row AS ("AZReportID" integer, "EventLogID" integer, "ClientID" bigint, "LastName" text, "FirstName" text,
  "ReportType" text, "SendDt" timestamp, "ServiceDt" timestamp, "AddDt" timestamp);
-- The five AZ report lists share one filter and one page of rows.
CREATE FUNCTION azreport_list("Filter" text, "CurrentPage" integer, "PageSize" integer, "BeginDT" timestamp, "EndDT" timestamp,
    "ClientID" text, "FirstName" text, "LastName" text, "ServiceDt" timestamp, "SendDt" timestamp)
RETURNS SETOF azreport_row LANGUAGE sql AS $$
  SELECT a.azreportid, a.eventlogid, a.clientid, c.lastname, c.firstname, t.description, a.senddt, e.servicedate, a.adddt
  FROM azreport a LEFT JOIN client c ON c.clientid = a.clientid LEFT JOIN eventlog e ON e.eventlogid = a.eventlogid
  LEFT JOIN azreporttype t ON t.eventlogserviceid = e.eventlogserviceid
  -- failed: the state answered with a return code; held: on hold; to approve: not approved yet; not sent: approved,
  -- waiting; sent: sent without a failure.
  WHERE CASE $1 WHEN 'failed' THEN coalesce(a.azreturncodeid, 0) > 0 WHEN 'held' THEN a.hold
                WHEN 'toapprove' THEN NOT a.approved AND NOT a.hold
                WHEN 'notsent' THEN a.approved AND a.senddt IS NULL AND NOT a.hold
                ELSE a.senddt IS NOT NULL AND coalesce(a.azreturncodeid, 0) = 0 END
    AND ($4 IS NULL OR a.adddt >= $4) AND ($5 IS NULL OR a.adddt < $5 + interval '1 day')
    AND (coalesce($6, '') = '' OR a.clientid::text = $6)
    AND (coalesce($7, '') = '' OR c.firstname ILIKE $7 || '%') AND (coalesce($8, '') = '' OR c.lastname ILIKE $8 || '%')
    AND ($9 IS NULL OR e.servicedate::date = $9::date) AND ($10 IS NULL OR a.senddt::date = $10::date)
  ORDER BY a.adddt DESC, a.azreportid DESC
  LIMIT greatest($3, 1) OFFSET greatest($2 - 1, 0) * greatest($3, 1) $$;

CREATE FUNCTION usp_azreport_failedlist("CurrentPage" integer, "PageSize" integer, "BeginDT" timestamp, "EndDT" timestamp,
    "ClientID" text, "FirstName" text, "LastName" text, "ServiceDt" timestamp, "SendDt" timestamp)
RETURNS SETOF azreport_row LANGUAGE sql AS $$ SELECT * FROM azreport_list('failed', $1, $2, $3, $4, $5, $6, $7, $8, $9) $$;

CREATE FUNCTION usp_azreport_heldlist("CurrentPage" integer, "PageSize" integer, "BeginDT" timestamp, "EndDT" timestamp,
    "ClientID" text, "FirstName" text, "LastName" text, "ServiceDt" timestamp, "SendDt" timestamp)
RETURNS SETOF azreport_row LANGUAGE sql AS $$ SELECT * FROM azreport_list('held', $1, $2, $3, $4, $5, $6, $7, $8, $9) $$;

CREATE FUNCTION usp_azreport_notsentlist("CurrentPage" integer, "PageSize" integer, "BeginDT" timestamp, "EndDT" timestamp,
    "ClientID" text, "FirstName" text, "LastName" text, "ServiceDt" timestamp, "SendDt" timestamp)
RETURNS SETOF azreport_row LANGUAGE sql AS $$ SELECT * FROM azreport_list('notsent', $1, $2, $3, $4, $5, $6, $7, $8, $9) $$;

CREATE FUNCTION usp_azreport_sentlist("CurrentPage" integer, "PageSize" integer, "BeginDT" timestamp, "EndDT" timestamp,
    "ClientID" text, "FirstName" text, "LastName" text, "ServiceDt" timestamp, "SendDt" timestamp)
RETURNS SETOF azreport_row LANGUAGE sql AS $$ SELECT * FROM azreport_list('sent', $1, $2, $3, $4, $5, $6, $7, $8, $9) $$;

CREATE FUNCTION usp_azreport_toapprovelist("CurrentPage" integer, "PageSize" integer, "BeginDT" timestamp, "EndDT" timestamp,
    "ClientID" text, "FirstName" text, "LastName" text, "ServiceDt" timestamp)
RETURNS SETOF azreport_row LANGUAGE sql AS $$ SELECT * FROM azreport_list('toapprove', $1, $2, $3, $4, $5, $6, $7, $8, NULL) $$;

------------------------------------------------------------------------------------------------ ALRIREX managers
CREATE FUNCTION usp_eventlog_save("VehicleID" bigint, "LocationID" integer, "AppointmentID" integer, "EventlogServiceID" integer,
    "SerialNumber" text, "ServiceDate" timestamp, "EventCount" integer, "TransactionType" text, "Client_FName" text,
    "Client_LName" text, "Comments" text, "AuditID" integer) RETURNS integer LANGUAGE sql AS $$
  INSERT INTO eventlog (vehicleid, clientid, locationid, appointmentid, eventlogserviceid, serialnumber, servicedate, eventcount,
    transactiontype, client_fname, client_lname, comments, addby)
  VALUES ($1, (SELECT v.clientid FROM vehicle v WHERE v.vehicleid = $1), $2, $3, $4, $5, $6, $7, $8, $9, $10, $11, $12)
  RETURNING eventlogid $$;

CREATE FUNCTION usp_eventlogdetail_insert("EventLogID" integer) RETURNS void LANGUAGE sql AS $$
  INSERT INTO eventlogdetail (eventlogid) VALUES ($1) $$;

CREATE FUNCTION usp_eventlog_history("VehicleID" bigint)
RETURNS TABLE("EventLogID" integer, "ServiceDate" timestamp, "SerialNumber" text, "EventCount" integer) LANGUAGE sql AS $$
  SELECT e.eventlogid, e.servicedate, e.serialnumber, e.eventcount FROM eventlog e WHERE e.vehicleid = $1 ORDER BY e.servicedate DESC $$;

CREATE FUNCTION usp_eventlogdetail_byreporttype("EventLogID" integer, "EventLogReportID" integer)
RETURNS TABLE("EventLogDetailID" integer, "EventLogCodeID" integer, "EventDT" timestamp) LANGUAGE sql AS $$
  SELECT d.eventlogdetailid, d.eventlogcodeid, d.eventdt FROM eventlogdetail d
  WHERE d.eventlogid = $1
    AND (NOT EXISTS (SELECT 1 FROM eventlogreportcode r WHERE r.eventlogreportid = $2)
         OR d.eventlogcodeid IN (SELECT r.eventlogcodeid FROM eventlogreportcode r WHERE r.eventlogreportid = $2))
  ORDER BY d.eventdt, d.eventlogdetailid $$;

CREATE FUNCTION usp_eventlogdetail_photoviolation("EventLogID" integer)
RETURNS TABLE("EventLogDetailID" integer, "EventLogCodeID" integer, "EventDT" timestamp) LANGUAGE sql AS $$
  SELECT d.eventlogdetailid, d.eventlogcodeid, d.eventdt FROM eventlogdetail d WHERE d.eventlogid = $1 AND d.violation
  ORDER BY d.eventdt $$;

CREATE FUNCTION usp_eventlog_reportinglist("StartDate" timestamp, "EndDate" timestamp, "LocationIDs" text,
    "EventLogCodeIDs" text, "ProgramTypeIDs" text, "MinEventCount" integer)
RETURNS TABLE("EventLogID" integer, "LocationID" integer, "ServiceDate" timestamp, "EventCount" integer) LANGUAGE sql AS $$
  SELECT e.eventlogid, e.locationid, e.servicedate, e.eventcount FROM eventlog e LEFT JOIN client c ON c.clientid = e.clientid
  WHERE e.servicedate >= $1 AND e.servicedate < $2 AND e.eventcount >= $6
    AND e.locationid = ANY (string_to_array($3, ',')::integer[])
    AND ($4 = '' OR EXISTS (SELECT 1 FROM eventlogdetail d WHERE d.eventlogid = e.eventlogid
                            AND d.eventlogcodeid = ANY (string_to_array($4, ',')::integer[])))
    AND ($5 = '' OR c.programtypeid = ANY (string_to_array($5, ',')::integer[]))
  ORDER BY e.servicedate $$;

-- Clients of the jurisdiction's locations (-1: none, for the header's columns); installed: with a unit in.
CREATE FUNCTION usp_client_search("JurisdictionID" integer, "Installed" boolean)
RETURNS TABLE("ClientID" bigint, "FirstName" text, "LastName" text, "DLNum" text, "LocationID" integer) LANGUAGE sql AS $$
  SELECT c.clientid, c.firstname, c.lastname, c.dlnum, c.locationid FROM client c JOIN location l ON l.locationid = c.locationid
  WHERE l.jurisdictionid = $1
    AND (NOT $2 OR EXISTS (SELECT 1 FROM vehicle v JOIN install n ON n.vehicleid = v.vehicleid WHERE v.clientid = c.clientid AND n.remdate IS NULL))
  ORDER BY c.lastname, c.firstname $$;

CREATE FUNCTION usp_client_listgeneral("LocationID" integer, "ClientStatusID" integer, "Archived" boolean, "Delinquent" boolean,
    "Filter" text, "BrandId" integer) RETURNS TABLE("ClientID" bigint, "FirstName" text, "LastName" text) LANGUAGE sql AS $$
  SELECT c.clientid, c.firstname, c.lastname FROM client c
  WHERE c.locationid = $1 AND c.clientstatusid = $2 AND coalesce(c.archived, false) = $3
    AND (NOT $4 OR coalesce(c.delinquent, false)) AND c.lastname ILIKE $5 || '%' AND coalesce(c.brandid, $6) = $6
  ORDER BY c.lastname, c.firstname $$;

CREATE FUNCTION usp_client_listmonitor("WebUserID" integer, "ClientStatusID" integer, "Archived" boolean, "Filter" text)
RETURNS TABLE("ClientID" bigint, "FirstName" text, "LastName" text) LANGUAGE sql AS $$
  SELECT c.clientid, c.firstname, c.lastname FROM client c JOIN monitorxref x ON x.clientid = c.clientid
  WHERE x.webuserid = $1 AND c.clientstatusid = $2 AND coalesce(c.archived, false) = $3 AND c.lastname ILIKE $4 || '%'
  ORDER BY c.lastname, c.firstname $$;

CREATE FUNCTION usp_client_listinstalled("LocationID" integer, "Delinquent" boolean, "Filter" text, "BrandId" integer)
RETURNS TABLE("ClientID" bigint, "FirstName" text, "LastName" text) LANGUAGE sql AS $$
  SELECT c.clientid, c.firstname, c.lastname FROM client c
  WHERE c.locationid = $1 AND (NOT $2 OR coalesce(c.delinquent, false)) AND c.lastname ILIKE $3 || '%'
    AND coalesce(c.brandid, $4) = $4
    AND EXISTS (SELECT 1 FROM vehicle v JOIN install n ON n.vehicleid = v.vehicleid WHERE v.clientid = c.clientid AND n.remdate IS NULL)
  ORDER BY c.lastname, c.firstname $$;
