-- Stand-in for the procedure that a task's SPNAME names: records one row of what it received and
-- returns 0. The parameters are those that the subform's ExecSP passes, each NULL when left out.
CREATE TABLE IF NOT EXISTS udp_call (
    id serial PRIMARY KEY,
    unit_sn text, material_unit text, prod_order text, part text, packages text,
    traceability_data text, station text, employee_id text, extra_data text);

CREATE OR REPLACE FUNCTION udp_record(
    xmlUnitSN text DEFAULT NULL, xmlMaterialUnit text DEFAULT NULL, xmlProdOrder text DEFAULT NULL,
    xmlPart text DEFAULT NULL, xmlPackages text DEFAULT NULL, xmlTraceabilityData text DEFAULT NULL,
    xmlStation text DEFAULT NULL, EmployeeID text DEFAULT NULL, xmlExtraData text DEFAULT NULL)
RETURNS integer LANGUAGE plpgsql AS $$
BEGIN
    INSERT INTO udp_call (unit_sn, material_unit, prod_order, part, packages, traceability_data,
                          station, employee_id, extra_data)
    VALUES (xmlUnitSN, xmlMaterialUnit, xmlProdOrder, xmlPart, xmlPackages, xmlTraceabilityData,
            xmlStation, EmployeeID, xmlExtraData);
    RETURN 0;
END $$;
