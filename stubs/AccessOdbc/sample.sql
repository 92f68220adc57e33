-- Sample rows for a manual run of part 034 (after schema.sql).
INSERT INTO Assets VALUES (1, 'A-100', 'Bohrmaschine'), (2, 'A-200', 'Wasserkocher');
INSERT INTO [Asset Tests] VALUES (10, 1, '2024-03-05 10:11:00', 'Meier', '', 1), (11, 2, '2024-03-05 10:12:00', 'Meier', 'Kabel defekt', 0);
INSERT INTO [Asset Test Records] VALUES (10, 'Visual', '', '', 1), (10, 'Earth', '0.12', 'Ohm', 1), (10, 'Insulation', '>19.9', 'MOhm', 1),
  (11, 'Visual', '', '', 0), (11, 'Earth', '1.50', 'Ohm', 0);
