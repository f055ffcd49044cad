-- Alpha code
SELECT 'Bravo';
