-- The client's database: the tables that the purchase order print reads, and its two
-- stored procedures as functions that return XML text, or an error text for an unknown code.
CREATE TABLE cities (citycode integer PRIMARY KEY, cityname text NOT NULL);

CREATE TABLE stores (
    storecode integer PRIMARY KEY, storebrandname text NOT NULL, address1 text, address2 text, address3 text,
    citycode integer REFERENCES cities, pincode text, landline text, tinnumber text, cstnumber text, dlnumber text);

CREATE TABLE suppliers (
    suppliercode integer PRIMARY KEY, suppliername text NOT NULL, address1 text, address2 text, address3 text,
    citycode integer REFERENCES cities, pincode text, landline text, mobile text, cstnumber text, tinnumber text, dlnumber text);

CREATE TABLE poheader (
    storecode integer REFERENCES stores, podate date, ponumber integer, poseries text, ispending boolean,
    suppliercode integer NOT NULL, transactionvalidity integer NOT NULL DEFAULT 0, remarks text, parentponumber integer,
    totalqty numeric NOT NULL, subtotal numeric NOT NULL, totalvat numeric NOT NULL, totalamount numeric NOT NULL,
    username text, approvedby text,
    PRIMARY KEY (storecode, podate, ponumber, poseries, ispending));

CREATE TABLE podetail (
    storecode integer, podate date, ponumber integer, poseries text, ispending boolean, sno integer,
    productname text NOT NULL, purchaseunit text, stockordered numeric NOT NULL, freeqty numeric NOT NULL DEFAULT 0,
    discountper numeric NOT NULL DEFAULT 0, purchaseprice numeric NOT NULL, unitdescription text, mrp numeric NOT NULL,
    taxdescription text, netamount numeric NOT NULL,
    PRIMARY KEY (storecode, podate, ponumber, poseries, ispending, sno),
    FOREIGN KEY (storecode, podate, ponumber, poseries, ispending) REFERENCES poheader);

CREATE TABLE setup (setupid integer PRIMARY KEY, clientname text NOT NULL, information text);

CREATE TABLE options (storecode integer REFERENCES stores, paramkey text, value text, PRIMARY KEY (storecode, paramkey));

CREATE FUNCTION ssp_GetStoreDetails4PrintOut(p_code text) RETURNS text LANGUAGE sql AS $$
    SELECT coalesce((SELECT xmlelement(name "StoreDetails", xmlelement(name "Store", xmlattributes(
        s.storebrandname AS "StoreBrandName", coalesce(s.address1, '') AS "Address1", coalesce(s.address2, '') AS "Address2",
        coalesce(s.address3, '') AS "Address3", coalesce(s.citycode, 0) AS "City", coalesce(c.cityname, '') AS "CityName",
        coalesce(s.pincode, '') AS "Pincode", coalesce(s.landline, '') AS "LandLine", coalesce(s.tinnumber, '') AS "TINNumber",
        coalesce(s.cstnumber, '') AS "CSTNumber", coalesce(s.dlnumber, '') AS "DLNumber")))::text
    FROM stores s LEFT JOIN cities c ON c.citycode = s.citycode WHERE s.storecode::text = p_code),
    'Store ' || p_code || ' not found')
$$;

CREATE FUNCTION ssp_GetSupplierDetails4PrintOut(p_code text) RETURNS text LANGUAGE sql AS $$
    SELECT coalesce((SELECT xmlelement(name "SupplierDetails", xmlelement(name "Supplier", xmlattributes(
        s.suppliercode AS "SupplierCode", s.suppliername AS "SupplierName", coalesce(s.address1, '') AS "SPAddress1",
        coalesce(s.address2, '') AS "SPAddress2", coalesce(s.address3, '') AS "SPAddress3", coalesce(s.citycode, 0) AS "SPCity",
        coalesce(c.cityname, '') AS "SPCityName", coalesce(s.pincode, '') AS "SPPinCode", coalesce(s.landline, '') AS "SPLandLine",
        coalesce(s.mobile, '') AS "SPMobile", coalesce(s.cstnumber, '') AS "TDCSTNumber", coalesce(s.tinnumber, '') AS "TDTINNumber",
        coalesce(s.dlnumber, '') AS "TDDLNumber")))::text
    FROM suppliers s LEFT JOIN cities c ON c.citycode = s.citycode WHERE s.suppliercode::text = p_code),
    'Supplier ' || p_code || ' not found')
$$;
