-- Sample master data: outlets and items belong to the larger pharmacy-store system,
-- which maintains them; these few rows only give the page something to work on.
INSERT INTO outlets (ou_code, ou_desc, mh_code) VALUES
    ('OU01', 'Main Pharmacy', 'HO1'),
    ('OU02', 'Emergency Pharmacy', 'HO1'),
    ('OU03', 'Ward Store', 'HO1'),
    ('OU04', 'Outpatient Pharmacy', 'HO2')
ON CONFLICT (ou_code) DO NOTHING;

INSERT INTO items (it_code, it_desc) VALUES
    ('IT001', 'Paracetamol 500mg Tablet'),
    ('IT002', 'Amoxicillin 250mg Capsule'),
    ('IT003', 'Normal Saline 500ml'),
    ('IT004', 'Insulin Glargine 100IU/ml')
ON CONFLICT (it_code) DO NOTHING;
