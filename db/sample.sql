-- A small sample for trying the page by hand: today's bookings of hospital H01.
INSERT INTO multihospital VALUES ('H01', 'City Hospital', 'Y');
INSERT INTO opsettings VALUES ('Y', 'Y', 'Y', 'Y', 'GEN');
INSERT INTO mrdserial VALUES (EXTRACT(YEAR FROM CURRENT_DATE), 41);
INSERT INTO consultsession VALUES ('S1', 'Morning'), ('S2', 'Evening');
INSERT INTO doctor VALUES ('D01', 'Dr. Asha Menon', 300, 0, 4101), ('D02', 'Dr. Ravi Kumar', 400, 18, 4102);
INSERT INTO patient VALUES
    ('P1001', 'Anil Joseph', '12 Beach Road', 'N', '2025/00012'),
    ('P1002', 'Meera Nair', '4 Hill View', 'N', NULL),
    ('P1003', 'John Thomas', '8 Park Street', 'N', NULL),
    ('P1004', 'Latha Pillai', '21 Lake Side', 'N', NULL),
    ('P1005', 'Suresh Babu', '3 Temple Lane', 'Y', NULL),
    ('P1006', 'Fathima Beevi', '17 Market Road', 'N', NULL);
INSERT INTO deathregister VALUES ('P1003', CURRENT_DATE - 3);
INSERT INTO admission VALUES ('P1004', CURRENT_DATE - 1, NULL);
INSERT INTO receiptline VALUES
    ('R1', 'P1001', 'CN', 'CA', 'GEN', 300), ('R2', 'P1002', 'CF', 'CA', 'GEN', 300),
    ('R3', 'P1003', 'CF', 'CR', 'GEN', 400), ('R4', 'P1004', 'CF', 'CA', 'GEN', 400),
    ('R5', 'P1005', 'CF', 'CA', 'GEN', 300);
INSERT INTO appointmentbooking (apbk_localhospitalcode, apbk_cappdate, apbk_ptno, apbk_doctorcode,
        apbk_sessioncode, apbk_token, apbk_time, rpc_slno, adc_consultfee) VALUES
    ('H01', CURRENT_DATE, 'P1001', 'D01', 'S1', 1, '09:00', 'R1', 'Y'),
    ('H01', CURRENT_DATE, 'P1002', 'D01', 'S1', 2, '09:15', 'R2', 'Y'),
    ('H01', CURRENT_DATE, 'P1003', 'D02', 'S2', 1, '17:00', 'R3', 'Y'),
    ('H01', CURRENT_DATE, 'P1004', 'D02', 'S2', 2, '17:15', 'R4', 'Y'),
    ('H01', CURRENT_DATE, 'P1005', 'D01', 'S2', 3, '17:30', 'R5', 'Y'),
    ('H01', CURRENT_DATE, 'P1006', 'D02', 'S1', 3, '10:00', NULL, 'N');
