-- Stand-in for the larger program's registration, admission and blood-bank master screens,
-- which are not part of this code: a few patients, their admissions and the masters the
-- Blood Requisition Form reads, and one earlier request with an issued bag (hospital H1).

INSERT INTO bloodgroup VALUES ('BG1', 'A+'), ('BG2', 'B+'), ('BG3', 'O+'), ('BG4', 'AB-');
INSERT INTO patient VALUES
    ('P0001', 'Anita Thomas', date '1986-04-12', 'Female', 'BG1'),
    ('P0002', 'Rahul Menon', date '1959-11-03', 'Male', 'BG3'),
    ('P0003', 'Joseph Varghese', date '2001-07-21', 'Male', 'BG2');
INSERT INTO department VALUES ('D01', 'General Surgery'), ('D02', 'Obstetrics');
INSERT INTO doctor VALUES ('DR01', 'Meera Nair', 'TCMC-40211', 'D02'), ('DR02', 'Arun Pillai', 'TCMC-38870', 'D01');
INSERT INTO room VALUES ('RM1', 'Ward 3 - Female'), ('RM2', 'Ward 5 - Surgical');
INSERT INTO bed VALUES ('B301', '3-01', 'RM1'), ('B502', '5-02', 'RM2'), ('B503', '5-03', 'RM2');
INSERT INTO reason VALUES ('RS1', 'Post partum haemorrhage', 'Yellow'), ('RS2', 'Pre-operative', 'LightGreen'),
    ('RS3', 'Anaemia', 'Pink');
INSERT INTO inpatient (ip_no, pt_no, bd_code, do_code, rs_code, ip_admitdt) VALUES
    ('IP26-0101', 'P0001', 'B301', 'DR01', 'RS1', timestamp '2026-12-10 09:30'),
    ('IP26-0102', 'P0002', 'B502', 'DR02', 'RS2', timestamp '2026-12-12 14:00');
INSERT INTO inpatient VALUES
    ('IP25-0900', 'P0003', 'B503', 'DR02', 'RS3', timestamp '2025-05-02 10:00', timestamp '2025-05-09 11:00');
INSERT INTO component VALUES ('C01', 'RBC'), ('C02', 'FFP'), ('C03', 'Platelets'), ('C04', 'Cryoprecipitate'),
    ('C05', 'Whole Blood');
INSERT INTO componenttype VALUES ('T01', 'Packed Cells'), ('T02', 'Leucodepleted'), ('T03', 'Washed');

INSERT INTO bloodrequest (br_code, ho_code, br_ptno, br_bloodgroup, br_ipno, br_bedno, br_indication,
    br_requesteddoctor, br_pretransfuse, br_reasonpretransfuse, br_pregho, br_requesteddt, br_requireddt,
    br_emergency, br_requesttype, br_grouptestlab, br_samplecollected, br_user)
VALUES ('BR000000', 'H1', 'P0001', 'BG1', 'IP26-0101', 'B301', 'RS1', 'DR01', 'N', 'N', 'N',
    timestamp '2026-12-10 10:15', timestamp '2026-12-10 12:00', 'E', 'A', 'I', 'Y', 'NURSE1');
INSERT INTO bloodrequestdetl VALUES ('BR000000', 'H1', 1, 'C01', 'T01', 2);
INSERT INTO bagissue VALUES ('BR000000', 'H1', timestamp '2026-12-10 11:40', 'BAG-2026-0457');
